' Drives a pair of cascading combo boxes, Ku0 and Ku1, whose item texts begin with a fixed-width
' code, and turns their selections into codes, names and filtered master rows. The module holds
' one shared 選挙区開票区Container in areaConteiner. SetAreaComboTab replaces it, and the reload methods
' create it on first use and rebind it to the combos they are given. Binding runs through
' Initialize, which also refetches the Constituency master. Reload then fills Ku0, and Ku1_Reload
' refills Ku1 from the Ku0 code, so Ku0 must be filled before Ku1. Under Option Compare Text, =
' and <> string comparisons in this file ignore case.
Option Compare Text

Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Module AreaTab
    Public Sub SetAreaComboTab(ByVal tab As TabControl,
            Optional ByVal ku0Name As String = "_CmbKu_0",
            Optional ByVal ku1Name As String = "_CmbKu_1",
            Optional ByVal ku0LabelName As String = "Label5",
            Optional ByVal senkyoType As String = "")

        '選挙区名変更が「する」の場合

        If AppGlobal.System.PluralWard Then
            ' The page index is fixed at the second page, so a TabControl with fewer than two
            ' pages makes this index throw.
            Dim tp2 As TabPage = tab.TabPages(1) ' Kuシートは２枚目

            '選挙区/開票区コンボボックス関連コントロールのセットアップ
            areaConteiner = New 選挙区開票区Container()
            ' The is単一行政区 argument is the inverse of UseTerminalPluralWard. SetControls both binds
            ' and fills the combos, so they are loaded when this returns.
            areaConteiner.SetControls(
                tp2,
                選挙区開票区Combobox_Is行政区(),
                Not AppGlobal.Terminal.UseTerminalPluralWard, ku0Name, ku1Name, ku0LabelName, senkyoType)


            ' The page holding the combos is brought to the front only in 行政区 mode; otherwise the
            ' first page is shown.
            If 選挙区開票区Combobox_Is行政区() Then
                tab.SelectedIndex = 1
            Else
                tab.SelectedIndex = 0
            End If

        End If
    End Sub
    ''' <summary>
    ''' This container is shared by all callers of the module and is Nothing until SetAreaComboTab
    ''' or a reload method runs. While it is Nothing, the code properties below return empty
    ''' strings.
    ''' </summary>
    Private areaConteiner As 選挙区開票区Container
    Public ReadOnly Property 選挙区開票区Container() As 選挙区開票区Container
        Get
            Return areaConteiner
        End Get
    End Property
    Public ReadOnly Property Ku0_SelectedCode() As String
        Get
            If areaConteiner Is Nothing Then
                Return ""
            End If
            Return areaConteiner.Ku0_SelectedCode()
        End Get
    End Property
    Public ReadOnly Property Ku1_SelectedCode() As String
        Get
            If areaConteiner Is Nothing Then
                Return ""
            End If
            Return areaConteiner.Ku1_SelectedCode()
        End Get
    End Property
    ''' <summary>
    ''' Rebinds the shared container to the given pair and refills both combos. It returns without
    ''' doing anything when either combo is missing.
    ''' </summary>
    Public Sub 選挙区開票区ComboBox_Reload(
            ByVal Ku0 As ControlBasisCombobox,
            ByVal Ku1 As ControlBasisCombobox,
            Optional ByVal senkyoType As String = "")

        If Ku0 Is Nothing Then Return
        If Ku1 Is Nothing Then Return

        '選挙区/開票区コンボボックスの区分が「把握」の設定
        Try

            ' The existing container is reused but rebound to the given combos, so it follows
            ' whichever pair was reloaded last. Initialize also refetches the master data on each
            ' call.
            If areaConteiner Is Nothing Then areaConteiner = New 選挙区開票区Container()
            areaConteiner.Initialize(Ku0, Ku1, 選挙区開票区Combobox_Is行政区(), Not AppGlobal.Terminal.UseTerminalPluralWard)
            areaConteiner.Reload(senkyoType)
        Catch ex As Exception
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Refills only Ku1 from the current Ku0 code and leaves Ku0's items and selection as they are.
    ''' </summary>
    Public Sub Ku1_Reload(ByVal Ku0 As ControlBasisCombobox, ByVal Ku1 As ControlBasisCombobox)

        If Ku0 Is Nothing Then Return
        If Ku1 Is Nothing Then Return

        '選挙区/開票区コンボボックスの区分が「把握」の設定
        Try

            If areaConteiner Is Nothing Then areaConteiner = New 選挙区開票区Container()
            areaConteiner.Initialize(Ku0, Ku1, 選挙区開票区Combobox_Is行政区(), Not AppGlobal.Terminal.UseTerminalPluralWard)
            areaConteiner.Ku1_Reload()
        Catch ex As Exception
            Throw
        End Try

    End Sub
    Public Sub SetTokSpanFromWard(ByVal 投票区マスタ As IEnumerable(Of DataRow),
                              ByVal i_tok_0 As TextBox, ByVal d_tok_0 As Label,
                              ByVal i_tok_1 As TextBox, ByVal d_tok_1 As Label)

        ' Here 選挙区開票区Container resolves to the module property, not the class, so a container must
        ' already exist. The returned sequence is deferred, so Any, First and Last below each
        ' re-run the filter.
        Dim dds_tokmas_vw As IEnumerable(Of DataRow) = 選挙区開票区Container.LoadTokSpan(投票区マスタ.AsEnumerable)

        ' Nothing comes back when either combo is unbound. With no matching rows, the four
        ' controls keep their previous text.
        If dds_tokmas_vw IsNot Nothing AndAlso dds_tokmas_vw.Any Then

            Dim lastRow As DataRow
            ' The first and last rows give the two ends of the span because LoadTokSpan sorts by
            ' c_key. The exception is when both selections are ALL and Is単一行政区 is False; then rows
            ' arrive in source order.
            Dim firstRow As DataRow = dds_tokmas_vw.First
            lastRow = dds_tokmas_vw.Last
            i_tok_0.Text = firstRow.Field(Of String)("c_key")
            d_tok_0.Text = firstRow.Field(Of String)("c_data")
            i_tok_1.Text = lastRow.Field(Of String)("c_key")
            d_tok_1.Text = lastRow.Field(Of String)("c_data")

        End If
    End Sub
End Module

#Region "選挙区開票区SQL"
Public Class 選挙区開票区Container

    ''' <summary>
    ''' This master is refilled by each Initialize call, and every source and code lookup below
    ''' reads from it.
    ''' </summary>
    Private MstConstituency As New Constituency
    Private Ku0 As ControlBasisCombobox = Nothing
    Private Ku1 As ControlBasisCombobox = Nothing
    Private ku0Label As Label = Nothing
    ''' <summary>
    ''' When True, the sources come from GetTerminalWard and GetTerminalCounting and the Ku0 code
    ''' width is 5. When False, constituency lists are used and the width is CodeLenConstituency.
    ''' </summary>
    Public Is行政区 As Boolean
    ''' <summary>
    ''' Together with Is行政区, this flag makes Reload preselect the second Ku0 entry. It also makes an
    ''' ALL/ALL selection filter rows by KuKai_Source_Codes instead of returning every row.
    ''' </summary>
    Public Is単一行政区 As Boolean

    ''' <summary>
    ''' Leaves the container unbound, so Initialize or SetControls must run before selections can be
    ''' read; until then the code and name methods return empty strings.
    ''' </summary>
    Public Sub New()

    End Sub

    Public Sub New(ByVal ku0 As ControlBasisCombobox,
                   ByVal ku1 As ControlBasisCombobox,
                   ByVal is行政区 As Boolean, ByVal is単一行政区 As Boolean)

        Me.Initialize(ku0, ku1, is行政区, is単一行政区)

    End Sub

    Public Sub Initialize(ByVal ku0 As ControlBasisCombobox,
                          ByVal ku1 As ControlBasisCombobox,
                          ByVal is行政区 As Boolean, ByVal is単一行政区 As Boolean)
        Me.Ku0 = ku0
        Me.Ku1 = ku1
        Me.Is行政区 = is行政区
        Me.Is単一行政区 = is単一行政区
        ' The master is fetched on every Initialize, so each rebind or reload reads the current
        ' database contents.
        MstConstituency.GetData(AppGlobal.DB)


    End Sub

    Public Sub Initialize(ByVal ku0 As ControlBasisCombobox,
                          ByVal ku1 As ControlBasisCombobox,
                          ByVal ku0label As Label,
                          ByVal is行政区 As Boolean, ByVal is単一行政区 As Boolean)
        Me.Initialize(ku0, ku1, is行政区, is単一行政区)
        Me.ku0Label = ku0label
    End Sub

    Public Sub SetControls(ByVal areaControl As Control,
                           ByVal is行政区 As Boolean,
                           ByVal is単一行政区 As Boolean,
                           Optional ByVal ku0Name As String = "_CmbKu_0",
                           Optional ByVal ku1Name As String = "_CmbKu_1",
                           Optional ByVal ku0LabelName As String = "Label5",
                           Optional ByVal senkyoType As String = "")

        ' Only the direct children of areaControl are searched for the combos, while the label
        ' lookup below also searches nested containers. A name that is not found leaves that combo
        ' Nothing, and Reload then does nothing.
        Dim area As IEnumerable(Of ControlBasisCombobox) =
            areaControl.Controls.OfType(Of ControlBasisCombobox)()

        Dim ku0 As ControlBasisCombobox = area.FirstOrDefault(Function(c) c.Name = ku0Name)
        Dim ku1 As ControlBasisCombobox = area.FirstOrDefault(Function(c) c.Name = ku1Name)

        Initialize(ku0, ku1,
                   TryCast(areaControl.Controls.Find(ku0LabelName, True).FirstOrDefault, Label),
                   is行政区, is単一行政区)
        ' This must follow Initialize because the label reference and Is行政区 are set there.
        Me.SetLabelState()

        Reload(senkyoType)
    End Sub

    Private Sub SetLabelState(Optional ByVal target As Label = Nothing)
        If target IsNot Nothing Then
            ku0Label = target
        End If

        ' Outside 行政区 mode the label keeps the text it already has.
        If Is行政区 And ku0Label IsNot Nothing Then
            ku0Label.Text = "【行政区】"
        End If
    End Sub

    Public Sub Reload(Optional ByVal senkyoType As String = "")
        ' Without Ku0 nothing is filled, and Ku1 is left untouched too.
        If Ku0 Is Nothing Then Return

        Try

            Ku0.Items.Clear()
            Ku_Sen(Ku0, "ALL", senkyoType)
            ' Example: with items A, B and C and both flags True, index 1 selects B. A list with a
            ' single item falls back to index 0.
            If Is行政区 AndAlso Is単一行政区 Then
                If Ku0.Items.Count > 1 Then
                    Ku0.SelectedIndex = 1
                Else
                    Ku0.SelectedIndex = 0
                End If
            Else
                Ku0.SelectedIndex = 0
            End If
            ' Ku1 is rebuilt from the new Ku0 selection so the two combos stay consistent.
            Ku1_Reload()
        Catch ex As Exception
            Throw
        End Try
    End Sub

    Public ReadOnly Property Ku0_CodeLength As Integer
        Get
            Return If(Is行政区, 5, AppGlobal.System.CodeLenConstituency)
        End Get
    End Property
    Public Function Ku0_SelectedCode() As String
        If Ku0 Is Nothing Then
            Return ""
        End If
        ' This reads the item at SelectedIndex, while Ku0_SelectedName reads the edit text. The
        ' two agree only while the text matches the selected item.
        Dim selStr As String = VB6.GetItemString(Ku0, Ku0.SelectedIndex)
        If String.IsNullOrEmpty(selStr) Then
            Return ""
        End If
        ' Any text starting with ALL is reported as the bare word ALL, which callers compare
        ' against.
        If selStr.StartsWith("ALL") Then
            Return "ALL"
        End If
        ' Keeps the first Ku0_CodeLength characters. Example: a width of 5 and the text "00123 X"
        ' give "00123". Text shorter than the width makes Remove throw.
        Return selStr.Remove(Ku0_CodeLength).Trim
    End Function
    Public Function Ku0_SelectedName() As String
        If Ku0 Is Nothing Then
            Return ""
        End If
        Dim selStr As String = Ku0.Text
        If String.IsNullOrEmpty(selStr) Then
            Return ""
        End If
        If selStr.StartsWith("ALL") Then
            ' Drops the three letters of ALL; for example, "ALL X" gives "X".
            Return selStr.Substring(3).Trim
        End If
        ' Returns everything after the code prefix; for example, a width of 5 and "00123 X" give
        ' "X".
        Return selStr.Substring(Ku0_CodeLength).Trim
    End Function

    Public Sub Ku1_Reload()
        If Ku0 Is Nothing Then Return
        If Ku1 Is Nothing Then Return
        Try

            ' Ku_Kai receives either ALL or a Ku0 code and is relied on to repopulate Ku1 for it.
            Dim ku0Code As String = Ku0_SelectedCode()
            Ku_Kai(Ku1, ku0Code)
        Catch ex As Exception
            Throw
        Finally
            ' This runs in Finally, so Ku1 is reset to its first entry even when Ku_Kai throws.
            Ku1.SelectedIndex = 0
        End Try
    End Sub
    Public Function Ku1_SelectedCode() As String
        If Ku1 Is Nothing Then
            Return ""
        End If
        Dim selStr As String = Ku1.Text
        If String.IsNullOrEmpty(selStr) Then
            Return ""
        End If
        If selStr.StartsWith("ALL") Then
            Return "ALL"
        End If
        ' Uses the same split as Ku0 but with CodeLenCounting as the width, and it reads Ku1.Text
        ' rather than the selected item.
        Return selStr.Remove(AppGlobal.System.CodeLenCounting).Trim
    End Function
    Public Function Ku1_SelectedName() As String
        If Ku1 Is Nothing Then
            Return ""
        End If
        Dim selStr As String = Ku1.Text
        If String.IsNullOrEmpty(selStr) Then
            Return ""
        End If
        If selStr.StartsWith("ALL") Then
            Return selStr.Substring(3).Trim
        End If
        Return selStr.Substring(AppGlobal.System.CodeLenCounting).Trim
    End Function

    ''' <summary>
    ''' Filters the given rows on the 開票区コード column according to both selections, dropping rows
    ''' whose code is null or empty, then sorts them by c_key. It returns Nothing when a combo is
    ''' unbound.
    ''' </summary>
    Public Function LoadTokSpan(ByVal 投票区マスタ As IEnumerable(Of DataRow)) As IEnumerable(Of DataRow)
        If Ku0 Is Nothing Then Return Nothing
        If Ku1 Is Nothing Then Return Nothing

        Dim ku0Code As String
        Dim ku1Code As String

        Dim result As IEnumerable(Of DataRow) = 投票区マスタ

        ku0Code = Ku0_SelectedCode()
        ku1Code = Ku1_SelectedCode()

        ' When Ku1 is ALL, the set of allowed counting codes is built from the Ku0 selection, and
        ' only rows whose code is in that set are kept.
        If ku1Code.StartsWith("ALL") Then

            Dim wardCoudes As IEnumerable(Of String)
            If ku0Code.StartsWith("ALL") Then
                ' When both are ALL and Is単一行政区 is True, the set is every KuKai_Source code.
                ' Otherwise the rows are returned unfiltered and unsorted.
                If Me.Is単一行政区 Then
                    wardCoudes = KuKai_Source_Codes()
                Else
                    Return result
                End If
            Else
                ' For a specific Ku0 code, 行政区 mode uses that ward's counting codes. Otherwise it
                ' uses the codes of the constituency's counting entries.
                If Is行政区 Then
                    wardCoudes = MstConstituency.GetWardCountingCode(ku0Code)
                Else
                    wardCoudes = MstConstituency.GetConstituencyCounting(ku0Code).Select(Function(c) c.Code)
                End If
            End If

            ' The filter is deferred: the lambda runs per row each time the result is enumerated,
            ' checking Contains against wardCoudes.
            result = result.Where(Function(r)
                                      If r.IsNull("開票区コード") OrElse
                                         String.IsNullOrEmpty(r.Field(Of String)("開票区コード")) OrElse
                                         Not wardCoudes.Contains(r.Field(Of String)("開票区コード")) Then
                                          Return False
                                      End If
                                      Return True
                                  End Function)
        Else
            ' A specific Ku1 code keeps only exact matches, which are case-insensitive under
            ' Option Compare Text.
            result = result.Where(Function(r)
                                      If r.IsNull("開票区コード") OrElse
                                         String.IsNullOrEmpty(r.Field(Of String)("開票区コード")) OrElse
                                         r.Field(Of String)("開票区コード") <> ku1Code Then
                                          Return False
                                      End If
                                      Return True
                                  End Function)

        End If
        ' This ordering lets callers take First and Last as the low and high ends of the span.
        result = result.OrderBy(Function(r As Data.DataRow) r.Field(Of String)("c_key"))
        Return result

    End Function

    Public Function LoadTokSpanCodes() As IEnumerable(Of String)
        Return LoadTokSpanCodes(Ku0_SelectedCode(), Ku1_SelectedCode())
    End Function

    ''' <summary>
    ''' Distinct is applied to the items returned by GetPollsArrayFromAreaCombobox before the codes
    ''' are projected.
    ''' </summary>
    Public Function LoadTokSpanCodes(ByVal ku0Code As String, ByVal ku1Code As String) As IEnumerable(Of String)
        Return MstConstituency _
            .GetPollsArrayFromAreaCombobox(ku0Code, ku1Code) _
            .Distinct() _
            .Select(Function(c) c.Code)
    End Function

    Public Function KuSen_Source(ByVal senkyoType As String) As CodeItemString()
        If Is行政区 Then
            ' senkyoType is ignored in this branch, and the terminal's system name is upper-cased
            ' before the lookup.
            Return MstConstituency.GetTerminalWard(AppGlobal.Terminal.SystemName.ToUpper)
        Else
            Return MstConstituency.GetConstituencyArray(senkyoType)
        End If
    End Function

    Public Function KuSen_Source_Codes(ByVal senkyoType As String) As String()
        Return KuSen_Source(senkyoType).Select(Function(r) r.Code).ToArray
    End Function
    Public Function KuSen_CurrentArea(ByVal senkyoType As String) As CodeItemString()
        ' ALL expands to the whole source list. Otherwise a one-item array is built from the
        ' current Ku0 name and code.
        If Ku0_SelectedCode() = "ALL" Then
            Return Me.KuSen_Source(senkyoType)
        Else
            Dim source(0) As CodeItemString

            source(0) = New CodeItemString(Ku0_SelectedName(), Ku0_SelectedCode())

            Return source
        End If
    End Function
    Public Function KuKai_Source(Optional ByVal wardCode As String = "") As CodeItemString()
        If Is行政区 Then

            ' An empty string and ALL both mean no ward filter.
            If wardCode <> "ALL" And wardCode <> "" Then
                Return MstConstituency.GetTerminalCounting(AppGlobal.Terminal.SystemName.ToUpper, wardCode)
            Else
                Return MstConstituency.GetTerminalCounting(AppGlobal.Terminal.SystemName.ToUpper)
            End If
        Else
            If wardCode <> "ALL" And wardCode <> "" Then
                Return MstConstituency.GetConstituencyCounting(wardCode)
            Else
                Return MstConstituency.GetCountingArray()
            End If
        End If
    End Function
    Public Function KuKai_Source_Codes(Optional ByVal wardCode As String = "") As String()
        Return KuKai_Source(wardCode).Select(Function(r) r.Code).ToArray
    End Function
    ''' <summary>
    ''' Returns a two-element jagged array: index 0 holds the Ku0 entries and index 1 holds the Ku1
    ''' entries.
    ''' </summary>
    Public Function CurrentArea(ByVal senkyoType As String) As CodeItemString()()
        Dim ku0_curr() = KuSen_CurrentArea(senkyoType)
        Dim ku1_curr() As CodeItemString = Nothing


        If Ku1_SelectedCode() = "ALL" Then
            ' The counting list is narrowed only when Ku0 resolves to exactly one entry. Example:
            ' Ku0 "00123" yields KuKai_Source("00123"), while Ku0 ALL with three entries yields
            ' KuKai_Source("") and the full list.
            Dim ward As String = If(ku0_curr.Count = 1, ku0_curr(0).Code, "")
            ku1_curr = KuKai_Source(ward)
        Else

            Dim source(0) As CodeItemString
            source(0) = New CodeItemString(Ku1_SelectedName(), Ku1_SelectedCode())
            ku1_curr = source

        End If

        Return { _
            ku0_curr, ku1_curr _
        }
    End Function
    ''' <summary>
    ''' This is the code-only twin of CurrentArea, with the same narrowing rule; it returns the Ku0
    ''' codes followed by the Ku1 codes.
    ''' </summary>
    Public Function CurrentAreaCodes(ByVal senkyoType As String) As String()()
        Dim areaCodes As String() = Nothing


        Dim ku0_curr() As String = Nothing
        If Ku0_SelectedCode() = "ALL" Then
            ku0_curr = KuSen_Source_Codes(senkyoType)
        Else
            ku0_curr = New String() {Ku0_SelectedCode()}
        End If

        If Ku1_SelectedCode() = "ALL" Then
            Dim ward As String = If(ku0_curr.Count = 1,
                                    ku0_curr(0),
                                    "")
            areaCodes = KuKai_Source_Codes(ward)
        Else
            areaCodes = New String() {Ku1_SelectedCode()}
        End If

        Return {
            ku0_curr, areaCodes
        }
    End Function
End Class
#End Region
