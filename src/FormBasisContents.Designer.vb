<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormBasisContents

    Inherits FormBasis

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        SuspendLayout()
        '
        'FormBasisContents
        '
        AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 15.0!)
        ClientSize = New System.Drawing.Size(336, 317)
        Name = "FormBasisContents"
        StartPosition = FormStartPosition.CenterParent
        ResumeLayout(False)

    End Sub

End Class
