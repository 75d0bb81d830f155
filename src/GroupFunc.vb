''' <summary>グループ情報の権限項目 (GroupFunction.myGF)。</summary>
Public Enum GroupFunc
    期日前_受付場所別投票状況 = 0
End Enum
