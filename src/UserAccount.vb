Option Compare Text
Option Strict On
Option Explicit On

Public Class UserAccount
    ''' <summary>
    ''' Levels are ordered numbers compared with &gt;= and =: 0 guest, 20 reader, 50 power user, 90
    ''' master, 255 administrator. The reader level 20 sits off this ladder, because IsReader and
    ''' IsGuestUser single it out, so a level between guest and power user behaves differently
    ''' depending on whether it is exactly 20.
    ''' </summary>
    Public Const LEVEL_READER As Integer = 20
    Public Const LEVEL_GUESTUSER As Integer = 0
    Public Const LEVEL_POWERUSER As Integer = 50
    Public Const LEVEL_MASTER As Integer = 90
    Public Const LEVEL_ADMINISTRATOR As Integer = 255
    ''' <summary>
    ''' Fixed account constants. Login and CheckUser both accept these IDs before any database query
    ''' is made.
    ''' </summary>
    Private Const FIX_USER_00_ID As String = "634"
    Private Const FIX_USER_00_PASSWORD As String = ""                   '<ユーザーカウント:634，パスワード:ブランク（1)>
    Private Const FIX_USER_01_ID As String = "plans1"
    Private Const FIX_USER_01_PASSWORD As String = ""                   '<ユーザーカウント:plans1，パスワード:ブランク（1)>
    Private Const FIX_USER_SEARCH_ONLY_ID As String = "147"
    Private Const FIX_USER_SEARCH_ONLY_PASSWORD As String = ""          '<ユーザーカウント:147，パスワード:ブランク（1)>
    Private Const FIX_GROUP_ID As String = "Initializer"
    Private Const FIX_USER_PERSONAL_CODE As String = ""
    Private Const FIX_USER_PERSONAL_NAME As String = ""
    Private Const FIX_USER_ORGANIZATION_CODE As String = ""
    Private Const FIX_USER_ORGANIZATION_NAME As String = ""
    Private Const FIX_USER_POST_CODE As String = ""
    Private Const FIX_USER_POST_NAME As String = ""
    ''' <summary>
    ''' Content indexes fall into bands chosen by IsEnabled: 100 to 399 are guest-user screens, 400
    ''' to 599 power-user screens and 600 and above master screens. Indexes 0 to 99 are master-only
    ''' and need no table lookup.
    ''' </summary>
    Private Const CONTENTS_INDEX_GUESTUSER As Integer = 100
    Private Const CONTENTS_INDEX_POWERUSER As Integer = 400
    Private Const CONTENTS_INDEX_MASTER As Integer = 600
    ''' <summary>
    ''' 0 and 1 switch a whole screen off or on in the guest, power-user and print tables. 2, 4 and
    ''' 8 are bits tested against master-screen columns, which are also tested with 16 and 32.
    ''' </summary>
    Private Const RESTRICT_NONE As Integer = 0
    Private Const RESTRICT_ALL As Integer = 1
    Private Const RESTRICT_SEARCH As Integer = 2
    Private Const RESTRICT_ACCEPT As Integer = 4
    Private Const RESTRICT_CANCEL As Integer = 8
    ''' <summary>
    ''' Parallel arrays filled by the constructor. The ID at position i pairs with the password at
    ''' position i, and Login walks them together.
    ''' </summary>
    Private FIX_USER_ID() As String = Nothing
    Private FIX_USER_PASSWORD() As String = Nothing
    Private mUserID As String = Nothing
    Private mUserPersonalCode As String = Nothing
    Private mUserPersonalName As String = Nothing
    Private mUserOrganizationCode As String = Nothing
    Private mUserOrganizationName As String = Nothing
    Private mUserPostCode As String = Nothing
    Private mUserPostName As String = Nothing
    Private mGroupID As String = Nothing
    Private mLevel As Integer = 0
    ''' <summary>
    ''' Each restriction value array has an index array of the same length, built in clearValues.
    ''' Position i of the value array holds the right for the content index at position i of the
    ''' index array.
    ''' </summary>
    Private mRestrictGuestUser() As Integer = Nothing
    Private mRestrictGuestUserIndex() As Integer = Nothing
    Private mRestrictPowerUser() As Integer = Nothing
    Private mRestrictPowerUserIndex() As Integer = Nothing
    Private mRestrictMaster() As Boolean = Nothing
    Private mRestrictMasterIndex() As Integer = Nothing
    Private mRestrictPrint() As Integer = Nothing
    Private groupTable As DataTable = Nothing

    ''' <summary>
    ''' The fixed-user arrays are filled first, and clearValues must run here so the restriction
    ''' tables exist before any IsEnabled call; otherwise the loops in IsEnabled would reach
    ''' Nothing.
    ''' </summary>
    Public Sub New()
        ReDim FIX_USER_ID(2)
        ReDim FIX_USER_PASSWORD(2)
        FIX_USER_ID(0) = FIX_USER_00_ID
        FIX_USER_ID(1) = FIX_USER_01_ID
        FIX_USER_ID(2) = FIX_USER_SEARCH_ONLY_ID
        FIX_USER_PASSWORD(0) = FIX_USER_00_PASSWORD
        FIX_USER_PASSWORD(1) = FIX_USER_01_PASSWORD
        FIX_USER_PASSWORD(2) = FIX_USER_SEARCH_ONLY_PASSWORD
        clearValues()
    End Sub

    Public ReadOnly Property Level() As Integer
        Get
            Return mLevel
        End Get
    End Property

    Public ReadOnly Property GroupID() As String
        Get
            Return mGroupID
        End Get
    End Property

    Public ReadOnly Property UserID() As String
        Get
            Return mUserID
        End Get
    End Property

    Public ReadOnly Property UserOrganizationCode() As String
        Get
            Return mUserOrganizationCode
        End Get
    End Property

    Public ReadOnly Property UserOrganizationName() As String
        Get
            Return mUserOrganizationName
        End Get
    End Property

    Public ReadOnly Property UserPersonalCode() As String
        Get
            Return mUserPersonalCode
        End Get
    End Property

    Public ReadOnly Property UserPersonalName() As String
        Get
            Return mUserPersonalName
        End Get
    End Property

    Public ReadOnly Property UserPostCode() As String
        Get
            Return mUserPostCode
        End Get
    End Property

    Public ReadOnly Property UserPostName() As String
        Get
            Return mUserPostName
        End Get
    End Property

    ''' <summary>
    ''' The getter returns the field's own array reference. clearValues and setRestrictValues
    ''' rewrite these arrays in place after their first creation, so a caller holding one sees later
    ''' Login and Logout changes.
    ''' </summary>
    Public ReadOnly Property RestrictGuestUser() As Integer()
        Get
            Return mRestrictGuestUser
        End Get
    End Property

    Public ReadOnly Property RestrictGuestUserIndex() As Integer()
        Get
            Return mRestrictGuestUserIndex
        End Get
    End Property

    Public ReadOnly Property RestrictPowerUser() As Integer()
        Get
            Return mRestrictPowerUser
        End Get
    End Property

    Public ReadOnly Property RestrictPowerUserIndex() As Integer()
        Get
            Return mRestrictPowerUserIndex
        End Get
    End Property

    Public ReadOnly Property RestrictMaster() As Boolean()
        Get
            Return mRestrictMaster
        End Get
    End Property

    Public ReadOnly Property RestrictMasterIndex() As Integer()
        Get
            Return mRestrictMasterIndex
        End Get
    End Property

    Public ReadOnly Property RestrictPrint() As Integer()
        Get
            Return mRestrictPrint
        End Get
    End Property

    ''' <summary>
    ''' Checks credentials and a minimum level without changing this account's state. Fixed IDs pass
    ''' at once; otherwise the user row is joined to its group to get the level. The result is False
    ''' when the ID is absent, the password differs or the level is below intLevel, e.g. a group
    ''' level of 50 against intLevel 90 gives False.
    ''' </summary>
    Public Function CheckUser(ByRef strUserID As String, ByRef strPassword As String, _
                                ByRef dbOperate As Database, ByRef intLevel As Integer) As Boolean
        ' String.Equals is ordinal and case-sensitive, so Option Compare Text does not apply here,
        ' and "PLANS1" does not match the fixed ID.
        If strUserID.Equals(FIX_USER_00_ID) And strPassword.Equals("") Then
            Return True
        End If
        If strUserID.Equals(FIX_USER_01_ID) And strPassword.Equals("") Then
            Return True
        End If
        If strUserID.Equals(FIX_USER_SEARCH_ONLY_ID) And strPassword.Equals("") Then
            Return True
        End If
        ' Unlike Login, this method never opens a connection. The caller must supply one that is
        ' already created, or an ExceptionCommon is thrown.
        If dbOperate Is Nothing Then
            Throw New ExceptionCommon("データベース接続用クラスが準備されていません。")
        End If
        If dbOperate.IsCreated() = False Then
            Throw New ExceptionCommon("データベース接続が行われていません。")
        End If
        Dim messageE As MessageDialogErrorException = Nothing
        Dim ret As Boolean = True
        Dim sql As String
        sql = "SELECT u.[ID],u.[パスワード],g.[レベル] FROM [ユーザー情報] u INNER JOIN [グループ情報] g ON u.[グループ]=g.[グループ]"
        ' Single quotes are doubled so the ID stays one SQL string literal, e.g. ab'c becomes
        ' ab''c.
        sql &= " WHERE u.[ID]='" & strUserID.Replace("'", "''") & "';"
        Dim dt As DataTable = Nothing
        Try
            dt = dbOperate.GetDataTable(sql)
            Dim foundIndex As Integer = -1
            ' The rows are rescanned with an exact ordinal match, so any returned row whose ID
            ' differs from strUserID in case or width is skipped.
            For i As Integer = 0 To dt.Rows.Count - 1
                If CStr(dt.Rows(i)("ID")).Equals(strUserID) Then
                    foundIndex = i
                    Exit For
                End If
            Next
            If foundIndex < 0 Then
                ret = False
                Exit Try
            End If
            If CStr(dt.Rows(foundIndex)("パスワード")).Equals(strPassword) = False Then
                ret = False
                Exit Try
            End If
            ' CByte limits the level to 0 through 255. A stored level outside that range raises
            ' OverflowException, which the general catch wraps as ExceptionDbSelect.
            Dim userLevel As Byte = CByte(dt.Rows(foundIndex)("レベル"))
            If userLevel < intLevel Then
                ret = False
                Exit Try
            End If
        Catch e As MessageDialogErrorException
            messageE = e
            ret = False
        Catch e As Exception
            messageE = New ExceptionDbSelect(e.Message, e)
            ret = False
        End Try
        ' Disposal runs before any rethrow, so the table is released on both the success and
        ' failure paths.
        If dt IsNot Nothing Then
            dt.Dispose()
            dt = Nothing
        End If
        If Not messageE Is Nothing Then
            Throw messageE
        End If
        Return ret
    End Function

    Public Function IsAdministrator() As Boolean
        ' Only the top level 255 counts, and Login gives every fixed user exactly that level.
        Return (mLevel >= UserAccount.LEVEL_ADMINISTRATOR)
    End Function

    ''' <summary>
    ''' Both single-argument overloads check with UserAccountFunction.ALL.
    ''' </summary>
    Public Function IsEnabled(ByRef frmTarget As FormBasisContents) As Boolean
        Return Me.IsEnabled(frmTarget, UserAccountFunction.ALL)
    End Function

    Public Function IsEnabled(ByRef frmTarget As FormBasisContents, ByRef enmFunction As UserAccountFunction) As Boolean
        ' Passes the form's Index, so a form is judged exactly as its index alone would be.
        Return Me.IsEnabled(frmTarget.Index, enmFunction)
    End Function

    Public Function IsEnabled(ByRef intTargetIndex As Integer) As Boolean
        Return Me.IsEnabled(intTargetIndex, UserAccountFunction.ALL)
    End Function

    ''' <summary>
    ''' Picks the rule from the band the index falls in, then narrows it with that band's table. For
    ''' example, with level 50 and index 410, IsPowerUser is True, and the result is the table entry
    ''' for 410, which is True only when that entry is RESTRICT_ALL. An index below 0 gives False.
    ''' </summary>
    Public Function IsEnabled(ByRef intTargetIndex As Integer, ByRef enmFunction As UserAccountFunction) As Boolean
        Dim ret As Boolean = False
        If (intTargetIndex >= CONTENTS_INDEX_MASTER) Then
            ret = (Me.IsMaster Or Me.IsReader)
            If (ret = True) Then
                ' A master index missing from mRestrictMasterIndex leaves ret True, so any
                ' unlisted index at 600 or above is allowed to masters and readers. In the
                ' power-user and guest bands, a missing index gives False instead.
                For i As Integer = 0 To mRestrictMaster.Length - 1
                    If mRestrictMasterIndex(i) = intTargetIndex Then
                        ret = mRestrictMaster(i)
                        Exit For
                    End If
                Next
            End If
        ElseIf (intTargetIndex >= CONTENTS_INDEX_POWERUSER) Then
            ret = (Me.IsPowerUser Or Me.IsReader)
            If (ret = True) Then
                ret = getRestrictContentsFunction(intTargetIndex, enmFunction, mRestrictPowerUserIndex, mRestrictPowerUser)
            End If
        ElseIf (intTargetIndex >= CONTENTS_INDEX_GUESTUSER) Then
            ret = (Me.IsGuestUser Or Me.IsReader)
            If (ret = True) Then
                ret = getRestrictContentsFunction(intTargetIndex, enmFunction, mRestrictGuestUserIndex, mRestrictGuestUser)
            End If
        ElseIf (intTargetIndex >= 0) Then
            ' Indexes 0 to 99 need level 90 or more and use no table.
            ret = Me.IsMaster
        End If
        Return ret
    End Function

    Public Function IsFixUserID(ByRef strUserID As String) As Boolean
        Dim user As String
        Dim ret As Boolean = False
        ' Narrow turns full-width characters into half-width before trimming and upper-casing, so
        ' " ６３４ " or "PLANS1" both match here. That is looser than the exact match Login uses.
        user = StrConv(strUserID, VbStrConv.Narrow, 0).Trim().ToUpper()
        If FIX_USER_ID IsNot Nothing Then
            For i As Integer = 0 To FIX_USER_ID.Length - 1
                ret = user.Equals(StrConv(FIX_USER_ID(i), VbStrConv.Narrow, 0).Trim().ToUpper())
                If (ret = True) Then
                    Exit For
                End If
            Next
        End If
        Return ret
    End Function

    Public Function IsFixGroup(ByRef strGroup As String) As Boolean
        ' Uses the same normalisation as IsFixUserID, applied to the single fixed group ID.
        Return (StrConv(strGroup, VbStrConv.Narrow, 0).Trim().ToUpper().Equals(StrConv(FIX_GROUP_ID, VbStrConv.Narrow, 0).Trim().ToUpper()))
    End Function

    Public Function IsLevelReader(Optional ByVal pLevel As Boolean = False) As Boolean
        ' True only for a level of exactly 20, unlike IsReader, which also accepts higher levels.
        Return (mLevel = LEVEL_READER)
    End Function

    Public Function IsReader() As Boolean
        ' True for level 20 and for any level above it except exactly 50. For example, 30, 90 and
        ' 255 are readers, but 50 is not.
        If (mLevel < LEVEL_READER) Then
            Return False
        End If
        If (mLevel = LEVEL_POWERUSER) Then
            Return False
        ElseIf (mLevel = LEVEL_GUESTUSER) Then
            Return False
        End If
        Return True
    End Function

    Public Function IsGuestUser() As Boolean
        ' True for every level of 0 or more except exactly 20, so power users, masters and
        ' administrators also count as guest users.
        If (mLevel < LEVEL_GUESTUSER) Then
            Return False
        End If
        If (mLevel = LEVEL_READER) Then
            Return False
        End If
        Return True
    End Function

    Public Function IsMaster() As Boolean
        Return (mLevel >= LEVEL_MASTER)
    End Function

    Public Function IsPowerUser() As Boolean
        Return (mLevel >= LEVEL_POWERUSER)
    End Function

    Public Function IsSearchOnly() As Boolean
        ' After Logout mUserID is String.Empty, so this and IsAutoAccept return False until a
        ' fixed user logs in with that exact ID.
        Return (mUserID.Equals(FIX_USER_SEARCH_ONLY_ID))
    End Function

    Public Function IsAutoAccept() As Boolean
        Return (mUserID.Equals(FIX_USER_01_ID))
    End Function

    ''' <summary>
    ''' Replaces the current session: state is cleared first, fixed IDs are tried, then the database
    ''' row and its group columns fill the user fields and restriction tables. Any failure clears
    ''' the state again before the exception is thrown, so the account is not left half logged in.
    ''' </summary>
    Public Sub Login(ByRef strUserID As String, ByRef strPassword As String, _
                        ByRef dbOperate As Database, ByRef bolPasswordOmit As Boolean)
        Me.Logout()
        ' A matching fixed ID ends the search either way. The right password logs in as
        ' administrator, while a wrong one throws at once and never falls through to the database.
        For i As Integer = 0 To FIX_USER_ID.Length - 1
            If strUserID.Equals(FIX_USER_ID(i)) Then
                If strPassword.Equals(FIX_USER_PASSWORD(i)) Then
                    mUserID = FIX_USER_ID(i)
                    mUserPersonalCode = FIX_USER_PERSONAL_CODE
                    mUserPersonalName = FIX_USER_PERSONAL_NAME
                    mUserOrganizationCode = FIX_USER_ORGANIZATION_CODE
                    mUserOrganizationName = FIX_USER_ORGANIZATION_NAME
                    mUserPostCode = FIX_USER_POST_CODE
                    mUserPostName = FIX_USER_POST_NAME
                    mGroupID = FIX_GROUP_ID
                    mLevel = UserAccount.LEVEL_ADMINISTRATOR
                    ' Passing Nothing as the row leaves every table at its level-based default.
                    ' For level 255 that is RESTRICT_ALL in the guest, power-user and print tables
                    ' and True for every master entry.
                    Me.setRestrictValues(mLevel, Nothing)
                    Exit Sub
                Else
                    Throw New ExceptionCommon("パスワードが違います。")
                End If
            End If
        Next i
        If dbOperate Is Nothing Then
            Throw New ExceptionCommon("指定されたユーザーIDは登録されていません。")
        End If
        ' Remembering whether the connection already existed lets the method close only a
        ' connection it opened itself, leaving a caller's open connection alone.
        Dim flgCreated As Boolean = dbOperate.IsCreated
        If flgCreated = False Then
            Try
                ' Any ExceptionDbConnect is rethrown unchanged. No user field has been set at this
                ' point, because Logout already cleared the state.
                dbOperate.CreatConnection(-1)
            Catch e As ExceptionDbConnect
                Throw
            End Try
        End If
        Dim messageE As MessageDialogErrorException = Nothing
        Dim sql As String
        sql = "SELECT u.[ID],u.[パスワード],u.[担当者コード],u.[担当者名],u.[組織コード],u.[組織名],u.[役職コード],u.[役職名],g.* FROM [ユーザー情報] u INNER JOIN [グループ情報] g ON u.[グループ]=g.[グループ]"
        sql &= String.Format(" WHERE u.[ID]='{0}';", strUserID.Replace("'", "''"))
        Dim dt As DataTable = Nothing
        Try
            dt = dbOperate.GetDataTable(sql)
            Dim foundIndex As Integer = -1
            For i As Integer = 0 To dt.Rows.Count - 1
                If CStr(dt.Rows(i)("ID")).Equals(strUserID) Then
                    foundIndex = i
                    Exit For
                End If
            Next
            If (foundIndex < 0) Then
                messageE = New ExceptionCommon("指定されたユーザーIDは登録されていません。")
                Exit Try
            End If
            ' The stored password is compared only when bolPasswordOmit is True. When it is False,
            ' the row is accepted with any password.
            If (bolPasswordOmit = True) And (CStr(dt.Rows(foundIndex)("パスワード")).Equals(strPassword) = False) Then
                messageE = New ExceptionCommon("パスワードが違います。")
                Exit Try
            End If
            mUserID = strUserID
            ' getDBString turns DBNull into String.Empty, so empty personal and organisation
            ' columns do not fail on conversion.
            mUserPersonalCode = Me.getDBString(dt.Rows(foundIndex)("担当者コード"))
            mUserPersonalName = Me.getDBString(dt.Rows(foundIndex)("担当者名"))
            mUserOrganizationCode = Me.getDBString(dt.Rows(foundIndex)("組織コード"))
            mUserOrganizationName = Me.getDBString(dt.Rows(foundIndex)("組織名"))
            mUserPostCode = Me.getDBString(dt.Rows(foundIndex)("役職コード"))
            mUserPostName = Me.getDBString(dt.Rows(foundIndex)("役職名"))
            mGroupID = CStr(dt.Rows(foundIndex)("グループ"))
            ' The group's level is read with CInt here, without the 0 to 255 range that
            ' CheckUser's CByte applies.
            mLevel = CInt(dt.Rows(foundIndex)("レベル"))
            ' This must follow the level assignment, because setRestrictValues chooses defaults
            ' from the level and then overrides them from the rights columns of the same joined
            ' row.
            Me.setRestrictValues(mLevel, dt.Rows(foundIndex))
        Catch e As MessageDialogErrorException
            messageE = e
        Catch e As Exception
            messageE = New ExceptionDbSelect(e.Message, e)
        End Try
        ' Logout runs before disposal and disconnection, so a failure partway through the field
        ' assignments leaves no mixed state.
        If messageE IsNot Nothing Then
            Me.Logout()
        End If
        If dt IsNot Nothing Then
            dt.Dispose()
            dt = Nothing
        End If
        ' Closes only what this call opened, on both success and failure.
        If flgCreated = False Then
            dbOperate.DestroyConnection()
        End If
        If messageE IsNot Nothing Then
            Throw messageE
        End If
    End Sub

    Public Sub Logout()
        Me.clearValues()
    End Sub

    ''' <summary>
    ''' Lists the group table's rights column names in a fixed order, with the last name taken from
    ''' GroupFunction rather than written as a literal.
    ''' </summary>
    Public Function getGroupTableControlFieldNames() As String()
        Dim gFunc As New GroupFunction
        Dim names() As String = {"R期日前受付", "R期日前代理登録", "R期日前入場券再発行", "R期日前返票", "R期日前投票状況", "R期日前日別集計総括表", _
                                "R当日投票受付", "R当日代理登録", "R当日入場券再発行", "R当日返票", "R入場券返戻", "R入場券返戻世帯", "R入場券返戻一括", _
                                "R不在受付", "R不在交付滞在地", "R不在交付施設", "R不在交付施設一括", "R不在交付郵便", "R不在交付船員（登録地）", "R不在交付船員（指定港）", "R不在交付国外", _
                                "R不在一般受理", "R不在受理施設一括", "R不在受理船員（指定港）", "R不在受理船員（洋上）", "R不在受理南極", "R不在返票", _
                                "R情報修正", "Rマスタ登録", "Rホスト連携", "Rサーバー管理", "R帳票", "Rバーコード設計", "Rラベル設計", "Rメッセージ設定", "R受付画面制御", "Rアカウント設定", "R動作区分", "R詳細設定", "R端末情報登録", _
                                gFunc.myGF(GroupFunc.期日前_受付場所別投票状況).FieldName _
                                }
        Return names
    End Function


    Public Function getGroupTableControlFieldDefaultValue(ByRef strFieldName As String) As String
        ' Returns "1", the RESTRICT_ALL value, for any field name.
        Return 1.ToString
    End Function


    ''' <summary>
    ''' Resets the identity fields and sets the level to 0. The index tables are built only on the
    ''' first call, while the value arrays are still Nothing; later calls reuse the same arrays and
    ''' only reset their entries, so references handed out by the properties stay current. There are
    ''' 14 guest, 15 power-user, 25 master and 1 print entries.
    ''' </summary>
    Private Sub clearValues()
        mUserID = String.Empty
        mUserPersonalCode = String.Empty
        mUserPersonalName = String.Empty
        mUserOrganizationCode = String.Empty
        mUserOrganizationName = String.Empty
        mUserPostCode = String.Empty
        mUserPostName = String.Empty
        mGroupID = String.Empty
        mLevel = 0
        If mRestrictGuestUser Is Nothing Then
            mRestrictGuestUserIndex = New Integer() {CONTENTS_INDEX_GUESTUSER, 101, 102, 103, 104, 105, 106, 200, 201, 202, 203, 300, 301, 302}
            ReDim mRestrictGuestUser(mRestrictGuestUserIndex.Length - 1)
        End If
        For i As Integer = 0 To mRestrictGuestUser.Length - 1
            mRestrictGuestUser(i) = RESTRICT_NONE
        Next
        If mRestrictPowerUser Is Nothing Then
            mRestrictPowerUserIndex = New Integer() {CONTENTS_INDEX_POWERUSER, 410, 411, 412, 413, 417, 414, 415, 416, 420, 421, 422, 423, 424, 430}
            ReDim mRestrictPowerUser(mRestrictPowerUserIndex.Length - 1)
        End If
        For i As Integer = 0 To mRestrictPowerUser.Length - 1
            mRestrictPowerUser(i) = RESTRICT_NONE
        Next
        If mRestrictMaster Is Nothing Then
            mRestrictMasterIndex = New Integer() {CONTENTS_INDEX_MASTER, 601, 602, 603, 610, 611, 612, 613, 620, 621, 622, 623, 624, 630, 631, 632, 633, 700, 701, 702, 703, 704, 705, 706, 707}
            ReDim mRestrictMaster(mRestrictMasterIndex.Length - 1)
        End If
        For i As Integer = 0 To mRestrictMaster.Length - 1
            mRestrictMaster(i) = False
        Next
        If mRestrictPrint Is Nothing Then
            ReDim mRestrictPrint(0)
        End If
        For i As Integer = 0 To mRestrictPrint.Length - 1
            mRestrictPrint(i) = RESTRICT_NONE
        Next
    End Sub

    Private Function getAbsenteeRestrictBit(ByRef intValue As Integer) As Integer
        ' Returns its argument unchanged for every input, so the absentee columns end up with the
        ' same values as the columns read directly.
        If (intValue = RESTRICT_NONE) Or (intValue = RESTRICT_ALL) Then
            Return intValue
        End If
        Return intValue
    End Function

    Private Function getMasterRestrictBit(ByVal objValue As Object) As Integer
        ' RESTRICT_ALL, the value every rights column gets by default, grants every sub-right.
        If CInt(objValue) = RESTRICT_ALL Then Return Byte.MaxValue
        ' Any other value is used as it is, e.g. 6 has the search (2) and accept (4) bits but not
        ' cancel (8).
        Return CInt(objValue)
    End Function

    Private Function getDBString(ByRef objValue As Object) As String
        ' DBNull becomes String.Empty, and other values go through CStr.
        If IsDBNull(objValue) Then
            Return String.Empty
        End If
        Return CStr(objValue)
    End Function

    ''' <summary>
    ''' Scans the parallel arrays for the first entry with the given content index. RESTRICT_NONE
    ''' gives False, RESTRICT_ALL gives True, and any other value, such as 2, also gives False, as
    ''' does an unlisted index. intIndexs must be at least as long as intValues.
    ''' </summary>
    Private Function getRestrictContentsFunction(ByRef intContentIndex As Integer, ByRef enmFunction As UserAccountFunction, _
                                                    ByRef intIndexs() As Integer, ByRef intValues() As Integer) As Boolean
        Dim ret As Boolean = False
        For i As Integer = 0 To intValues.Length - 1
            If intIndexs(i) = intContentIndex Then
                Select Case intValues(i)
                    Case RESTRICT_NONE
                        ret = False
                        Exit For
                    Case RESTRICT_ALL
                        ret = True
                        Exit For
                    Case Else
                        Exit For
                End Select
            End If
        Next
        Return ret
    End Function

    ''' <summary>
    ''' Fills the four restriction tables in two stages: first a level-based default for each slot,
    ''' then the group's column value for each slot whose default grants access, when a row is
    ''' given. A slot whose default is none or False keeps that value, whatever the row holds.
    ''' </summary>
    Private Sub setRestrictValues(ByRef intLevel As Integer, ByRef datRow As DataRow)
        Dim i As Integer
        Dim flg As Byte
        ' Any level of 0 or more defaults the guest table to RESTRICT_ALL; only a negative level
        ' gives RESTRICT_NONE.
        If (intLevel < LEVEL_GUESTUSER) Then
            flg = RESTRICT_NONE
        Else
            flg = RESTRICT_ALL
        End If
        For i = 0 To mRestrictGuestUser.Length - 1
            mRestrictGuestUser(i) = flg
            If ((flg = RESTRICT_ALL) And (datRow IsNot Nothing)) Then
                Select Case mRestrictGuestUserIndex(i)
                    Case CONTENTS_INDEX_GUESTUSER
                        mRestrictGuestUser(i) = CInt(datRow("R期日前受付"))
                    Case 101
                        mRestrictGuestUser(i) = CInt(datRow("R期日前代理登録"))
                    Case 102
                        mRestrictGuestUser(i) = CInt(datRow("R期日前入場券再発行"))
                    Case 103
                        mRestrictGuestUser(i) = CInt(datRow("R期日前返票"))
                    Case 104
                        mRestrictGuestUser(i) = CInt(datRow("R期日前投票状況"))
                    Case 105
                        mRestrictGuestUser(i) = CInt(datRow("R期日前日別集計総括表"))
                    Case 106
                        mRestrictGuestUser(i) = CInt(datRow("R期日前受付場所別投票状況"))
                    Case 200
                        mRestrictGuestUser(i) = CInt(datRow("R当日投票受付"))
                    Case 201
                        mRestrictGuestUser(i) = CInt(datRow("R当日代理登録"))
                    Case 202
                        mRestrictGuestUser(i) = CInt(datRow("R当日入場券再発行"))
                    Case 203
                        mRestrictGuestUser(i) = CInt(datRow("R当日返票"))
                    Case 300
                        mRestrictGuestUser(i) = CInt(datRow("R入場券返戻"))
                    Case 301
                        mRestrictGuestUser(i) = CInt(datRow("R入場券返戻世帯"))
                    Case 302
                        mRestrictGuestUser(i) = CInt(datRow("R入場券返戻一括"))
                End Select
            End If
        Next
        ' Readers at exactly 20 also get the power-user default, while level 0 or 30 gets
        ' RESTRICT_NONE.
        If (intLevel < LEVEL_POWERUSER) And (intLevel <> LEVEL_READER) Then
            flg = RESTRICT_NONE
        Else
            flg = RESTRICT_ALL
        End If
        For i = 0 To mRestrictPowerUser.Length - 1
            mRestrictPowerUser(i) = flg
            If ((flg = RESTRICT_ALL) And (datRow IsNot Nothing)) Then
                Select Case mRestrictPowerUserIndex(i)
                    Case CONTENTS_INDEX_POWERUSER
                        mRestrictPowerUser(i) = CInt(datRow("R不在受付"))
                    Case 410
                        ' The delivery and acceptance columns pass through getAbsenteeRestrictBit,
                        ' while reception at 400 and returns at 430 are read directly.
                        mRestrictPowerUser(i) = Me.getAbsenteeRestrictBit(CInt(datRow("R不在交付滞在地")))
                    Case 411
                        mRestrictPowerUser(i) = Me.getAbsenteeRestrictBit(CInt(datRow("R不在交付施設")))
                    Case 412
                        mRestrictPowerUser(i) = Me.getAbsenteeRestrictBit(CInt(datRow("R不在交付施設一括")))
                    Case 413
                        mRestrictPowerUser(i) = Me.getAbsenteeRestrictBit(CInt(datRow("R不在交付郵便")))
                    Case 417
                        ' Index 417 reads the same column as 413, so both slots always hold the
                        ' same value.
                        mRestrictPowerUser(i) = Me.getAbsenteeRestrictBit(CInt(datRow("R不在交付郵便")))
                    Case 414
                        mRestrictPowerUser(i) = Me.getAbsenteeRestrictBit(CInt(datRow("R不在交付船員（登録地）")))
                    Case 415
                        mRestrictPowerUser(i) = Me.getAbsenteeRestrictBit(CInt(datRow("R不在交付船員（指定港）")))
                    Case 416
                        mRestrictPowerUser(i) = Me.getAbsenteeRestrictBit(CInt(datRow("R不在交付国外")))
                    Case 420
                        mRestrictPowerUser(i) = Me.getAbsenteeRestrictBit(CInt(datRow("R不在一般受理")))
                    Case 421
                        mRestrictPowerUser(i) = Me.getAbsenteeRestrictBit(CInt(datRow("R不在受理施設一括")))
                    Case 422
                        mRestrictPowerUser(i) = Me.getAbsenteeRestrictBit(CInt(datRow("R不在受理船員（指定港）")))
                    Case 423
                        mRestrictPowerUser(i) = Me.getAbsenteeRestrictBit(CInt(datRow("R不在受理船員（洋上）")))
                    Case 424
                        mRestrictPowerUser(i) = Me.getAbsenteeRestrictBit(CInt(datRow("R不在受理南極")))
                    Case 430
                        mRestrictPowerUser(i) = CInt(datRow("R不在返票"))
                End Select
            End If
        Next
        Dim bolFlg As Boolean = (intLevel >= LEVEL_MASTER)
        ' bolFlg is recomputed on each pass, because the reader override changes it for particular
        ' indexes only.
        For i = 0 To mRestrictMaster.Length - 1
            'リードオンリーの処理
            bolFlg = (intLevel >= UserAccount.LEVEL_MASTER)
            ' A level-20 reader also gets indexes 600 to 603 and 610 to 613, the slots read from
            ' the R情報修正 and Rマスタ登録 columns. The other master slots stay False for readers.
            If intLevel = LEVEL_READER Then
                Select Case mRestrictMasterIndex(i)
                    Case 600, 601, 602, 603
                        bolFlg = True
                    Case 610, 611, 612, 613
                        bolFlg = True
                End Select
            End If

            mRestrictMaster(i) = bolFlg
            If (bolFlg = True) And (datRow IsNot Nothing) Then
                Select Case mRestrictMasterIndex(i)
                    Case 600
                        ' Each index tests one bit of its column after getMasterRestrictBit. For
                        ' example, a stored 10 has bits 8 and 2, so 600 and 602 are True and 601
                        ' is False.
                        mRestrictMaster(i) = (Me.getMasterRestrictBit(datRow("R情報修正")) And RESTRICT_SEARCH) = RESTRICT_SEARCH
                    Case 601
                        mRestrictMaster(i) = (Me.getMasterRestrictBit(datRow("R情報修正")) And RESTRICT_ACCEPT) = RESTRICT_ACCEPT
                    Case 602
                        mRestrictMaster(i) = (Me.getMasterRestrictBit(datRow("R情報修正")) And RESTRICT_CANCEL) = RESTRICT_CANCEL
                    Case 603
                        mRestrictMaster(i) = (Me.getMasterRestrictBit(datRow("R情報修正")) And 16) = 16
                    Case 610
                        mRestrictMaster(i) = (Me.getMasterRestrictBit(datRow("Rマスタ登録")) And RESTRICT_SEARCH) = RESTRICT_SEARCH
                    Case 611
                        mRestrictMaster(i) = (Me.getMasterRestrictBit(datRow("Rマスタ登録")) And RESTRICT_ACCEPT) = RESTRICT_ACCEPT
                    Case 612
                        mRestrictMaster(i) = (Me.getMasterRestrictBit(datRow("Rマスタ登録")) And RESTRICT_CANCEL) = RESTRICT_CANCEL
                    Case 613
                        mRestrictMaster(i) = (Me.getMasterRestrictBit(datRow("Rマスタ登録")) And 16) = 16
                    Case 620
                        mRestrictMaster(i) = (Me.getMasterRestrictBit(datRow("Rホスト連携")) And RESTRICT_SEARCH) = RESTRICT_SEARCH
                    Case 621
                        mRestrictMaster(i) = (Me.getMasterRestrictBit(datRow("Rホスト連携")) And RESTRICT_ACCEPT) = RESTRICT_ACCEPT
                    Case 622
                        mRestrictMaster(i) = (Me.getMasterRestrictBit(datRow("Rホスト連携")) And RESTRICT_CANCEL) = RESTRICT_CANCEL
                    Case 623
                        mRestrictMaster(i) = (Me.getMasterRestrictBit(datRow("Rホスト連携")) And 16) = 16
                    Case 624
                        mRestrictMaster(i) = (Me.getMasterRestrictBit(datRow("Rホスト連携")) And 32) = 32
                    Case 630
                        mRestrictMaster(i) = (Me.getMasterRestrictBit(datRow("Rサーバー管理")) And RESTRICT_SEARCH) = RESTRICT_SEARCH
                    Case 631
                        mRestrictMaster(i) = (Me.getMasterRestrictBit(datRow("Rサーバー管理")) And RESTRICT_ACCEPT) = RESTRICT_ACCEPT
                    Case 632
                        mRestrictMaster(i) = (Me.getMasterRestrictBit(datRow("Rサーバー管理")) And RESTRICT_CANCEL) = RESTRICT_CANCEL
                    Case 633
                        mRestrictMaster(i) = (Me.getMasterRestrictBit(datRow("Rサーバー管理")) And 16) = 16
                    Case 700
                        ' Indexes 700 to 707 take their column as a Boolean without
                        ' getMasterRestrictBit, so any nonzero value grants the screen.
                        mRestrictMaster(i) = CBool(datRow("Rバーコード設計"))
                    Case 701
                        mRestrictMaster(i) = CBool(datRow("Rラベル設計"))
                    Case 702
                        mRestrictMaster(i) = CBool(datRow("Rメッセージ設定"))
                    Case 703
                        mRestrictMaster(i) = CBool(datRow("R受付画面制御"))
                    Case 704
                        mRestrictMaster(i) = CBool(datRow("Rアカウント設定"))
                    Case 705
                        mRestrictMaster(i) = CBool(datRow("R動作区分"))
                    Case 706
                        mRestrictMaster(i) = CBool(datRow("R詳細設定"))
                    Case 707
                        mRestrictMaster(i) = CBool(datRow("R端末情報登録"))
                End Select
            End If
        Next
        ' The print default uses a plain level test, so, unlike in the power-user table, a reader
        ' at 20 gets RESTRICT_NONE here.
        If intLevel < LEVEL_POWERUSER Then
            flg = RESTRICT_NONE
        Else
            flg = RESTRICT_ALL
        End If
        For i = 0 To mRestrictPrint.Length - 1
            mRestrictPrint(i) = flg
            If ((flg = RESTRICT_ALL) And (datRow IsNot Nothing)) Then
                ' The single print slot takes the whole R帳票 value.
                mRestrictPrint(i) = CInt(datRow("R帳票"))
            End If
        Next
    End Sub
End Class
