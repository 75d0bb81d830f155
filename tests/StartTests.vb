<Collection("Database")>
Public Class StartTests

    ''' <summary>Every resource key that a designer reads is embedded under its form's class name.</summary>
    <Fact>
    Public Sub EveryDesignerFindsItsResources()
        Dim asm As Reflection.Assembly = GetType(Login).Assembly
        Dim missing As New List(Of String)
        For Each designer As String In Directory.GetFiles(Path.Combine(TestDatabase.RepoRoot(), "src"), "*.vb")
            Dim text As String = File.ReadAllText(designer)
            Dim owner As RegularExpressions.Match = RegularExpressions.Regex.Match(text, "ComponentResourceManager\(GetType\((\w+)\)\)")
            If Not owner.Success Then Continue For
            Dim manager As New ComponentModel.ComponentResourceManager(asm.GetType("Mirenia." & owner.Groups(1).Value))
            For Each key As RegularExpressions.Match In RegularExpressions.Regex.Matches(text, "resources\.Get(?:Object|String)\(""([^""]+)""\)")
                Try
                    If manager.GetObject(key.Groups(1).Value) Is Nothing Then missing.Add(owner.Groups(1).Value & ":" & key.Groups(1).Value)
                Catch ex As Resources.MissingManifestResourceException
                    missing.Add(owner.Groups(1).Value)
                End Try
            Next
        Next
        Assert.Empty(missing)
    End Sub

    <Fact>
    Public Sub LoginWindowIsBuilt()
        Using frm As New Login()
            Assert.Equal("Mirenia", frm.Controls.Find("LblTitle", True)(0).Text)
        End Using
    End Sub

    <Fact>
    Public Sub DatesShowInTheJapaneseEra()
        Dim fv As New FormatValue()
        Assert.Equal("令和05年04月09日", fv.ToJP(New Date(2023, 4, 9)))
        Dim d As Date
        Assert.True(fv.TryParseDate("R050409", d))
        Assert.Equal(New Date(2023, 4, 9), d)
    End Sub

    ''' <summary>A log folder that cannot be made (a file stands in its place) makes PutLog return False, not throw at its caller.</summary>
    <Fact>
    Public Sub PutLogReportsFalseWhenTheLogFolderCannotBeMade()
        Dim blocker As String = Path.Combine(Path.GetTempPath(), "mirenia-log-" & Guid.NewGuid().ToString("N"))
        File.WriteAllText(blocker, "")
        Dim oldDir As String = clsOpeLog.OutputDir, oldEnabled As Integer = clsOpeLog.Enabled
        ' The old logs are pruned on the first write of a day; this write is made the first.
        Dim prev As Reflection.FieldInfo = GetType(clsOpeLog).GetField("m_PrevDateTime", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static)
        prev.SetValue(Nothing, DateTime.MinValue)
        Try
            clsOpeLog.Enabled = 1
            clsOpeLog.OutputDir = blocker
            Assert.False(clsOpeLog.PutLog(clsOpeLog.LOGTYP.INF, "起動"))
        Finally
            clsOpeLog.OutputDir = oldDir
            clsOpeLog.Enabled = oldEnabled
            File.Delete(blocker)
        End Try
    End Sub
End Class
