' Maps a GroupFunc value to a newly created GroupFuncInfo on each call.
Option Compare Text
Public Class GroupFunction

    Function myGF(ByVal pGroupFunc As GroupFunc) As GroupFuncInfo
        Select Case pGroupFunc
            Case GroupFunc.期日前_受付場所別投票状況
                Return New GroupFuncInfo("kUkebetsuState", "期日前受付場所別投票状況")
            ' Every value other than 期日前_受付場所別投票状況 returns Nothing, so a result needs a Nothing
            ' check before use.
            Case Else
                Return Nothing
        End Select
    End Function

End Class
