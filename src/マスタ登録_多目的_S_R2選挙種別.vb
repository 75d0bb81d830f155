' Maintains the election-type master in an editable grid by overriding hooks of its base form.
' GetNeedData reads the valid work-kind and list-kind codes from the 選挙区分マスタ and 名簿区分マスタ tables
' into two lists, falling back to the private enums when a table has no rows. CheckInputData
' checks a c_wk or c_swk cell against those lists, so the lists must be loaded first, and
' DisposeValue clears them. SetTableDefault builds one preset row for each ElectionKind member,
' using the prefecture and local names from AppGlobal.System where it has them. Option Compare
' Text makes string comparisons in this file ignore case.
Option Compare Text

Public Class マスタ登録_多目的_S_R2選挙種別

    ' The codes of the global ElectionKind, ElectionWorkKind and ElectionListKind under the names this
    ' screen was written with; c_ad takes the ElectionKind name.
    Private Enum ElectionKind
        ''' <summary>
        ''' Each member becomes one preset row in SetTableDefault, and its value gives that row's
        ''' c_key; for example, SyuiKosen = 1 is stored as "01".
        ''' </summary>
        SyuiKosen = 1
        SyuiHirei = 2
        SyuiHosen = 3
        SangiKosen = 4
        SangiHirei = 5
        SangiHosen = 6
        TodouChiji = 7
        TodouKaigiin = 8
        TodouKaiHosen = 9
        SityoTyoutyo = 10
        SityoKaigiin = 11
        SityoHosen = 12
        SaikousaiSinsa = 13
        NougyoIinKai = 14
        UmikujyoIinKai = 15
        ZaisankuIinKai = 16
        TikoukairyouIinKai = 17
        KokuminTouhyou = 18
    End Enum
    ''' <summary>
    ''' These values are the accepted c_wk codes when 選挙区分マスタ is empty, and they are the c_wk values
    ''' written into the preset rows.
    ''' </summary>
    Private Enum ElectionWorkKind
        Kokusei = 1
        Todoufukenn = 2
        Sityousonayori = 3
        農政 = 4
    End Enum
    ''' <summary>
    ''' These values are the accepted c_swk codes when 名簿区分マスタ is empty. The codes jump from 4 to 9,
    ''' so under that fallback 5 to 8 are rejected.
    ''' </summary>
    Private Enum ElectionListKind
        TuujyouSenkyo = 0
        NougyoIinKai = 1
        UmikuIinKai = 2
        ZaisanKuIinKai = 3
        TikouKaiRyou = 4
        TyosaTouhyou = 9
    End Enum

#Region " コンストラクタ "
    Public Sub New()
        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()
    End Sub
#End Region

#Region " 変数宣言 "
    ''' <summary>
    ''' These hold boxed Integer codes filled by GetNeedData. They stay Nothing before loading,
    ''' after a failed load and after DisposeValue.
    ''' </summary>
    Private mElectionWorkKind As ArrayList = Nothing
    Private mElectionListKind As ArrayList = Nothing
#End Region

#Region " Protectedメソッド "

    Protected Overrides Sub InitializeSetting()
        LOCK_COLUMN = New String() {"c_key"}
        ITEMLOCK_USE = True
    End Sub

    ''' <summary>
    ''' Returns False to reject the edited cell, and a message is shown for a bad code. Columns not
    ''' named in the Select pass unchecked.
    ''' </summary>
    Protected Overrides Function CheckInputData(ByRef intRow As Integer, ByRef intCol As Integer, ByRef strValue As String) As Boolean
        Dim returnValue As Boolean = True
        Dim columnName As String = Me.DgvEdit.Columns(intCol).Name
        Select Case columnName
            Case "c_key"
                returnValue = Me.IsInputValueInteger(intRow, intCol, strValue, 2)
            Case "c_wk"
                returnValue = IsInputValueInteger(intRow, intCol, strValue)
                If returnValue Then
                    Dim intElectionWork As Integer = Integer.MinValue
                    ' ArrayList.IndexOf compares with Equals, so the parsed number must match a
                    ' stored Integer code; with codes {1,2,3,4}, an input of "3" is found at index
                    ' 2 and accepted.
                    If mElectionWorkKind IsNot Nothing Then intElectionWork = mElectionWorkKind.IndexOf(GetInteger(strValue))
                    ' The starting value of Integer.MinValue means that if the list is Nothing,
                    ' every c_wk entry is rejected as well.
                    If intElectionWork < 0 Then
                        ShowInformationBox(Me, ColumnHeaderText(intCol) & "には" & ColumnHeaderText(intCol) & "のコード値として設定されている数字を入力してください。")
                        returnValue = False
                    End If
                End If
            Case "c_swk"
                returnValue = IsInputValueInteger(intRow, intCol, strValue)
                If returnValue Then
                    Dim intListWork As Integer = Integer.MinValue
                    ' The c_swk check works like the c_wk check, but it uses the list-kind codes;
                    ' with the enum fallback, "9" is accepted and "5" is rejected.
                    If mElectionListKind IsNot Nothing Then intListWork = mElectionListKind.IndexOf(GetInteger(strValue))
                    If intListWork < 0 Then
                        ShowInformationBox(Me, ColumnHeaderText(intCol) & "には" & ColumnHeaderText(intCol) & "のコード値として設定されている数字を入力してください。")
                        returnValue = False
                    End If
                End If

            ' c_ad1 and c_ad2 are optional, so an empty or Nothing value passes, and only a
            ' non-empty value must be an integer.
            Case "c_ad1"
                If Not String.IsNullOrEmpty(strValue) Then
                    returnValue = IsInputValueInteger(intRow, intCol, strValue)
                End If
            Case "c_ad2"
                If Not String.IsNullOrEmpty(strValue) Then
                    returnValue = IsInputValueInteger(intRow, intCol, strValue)
                End If
        End Select
        Return returnValue
    End Function

    ''' <summary>
    ''' After this runs, both lists are Nothing, so CheckInputData rejects any c_wk or c_swk value
    ''' until GetNeedData runs again.
    ''' </summary>
    Protected Overrides Sub DisposeValue()
        mElectionWorkKind = Nothing
        mElectionListKind = Nothing
    End Sub

    ''' <summary>
    ''' Returns True only when both code lists are filled. The list-kind table is queried only if
    ''' the election-table load succeeded.
    ''' </summary>
    Protected Overrides Function GetNeedData() As Boolean
        Dim returnValue As Boolean = True
        ' New lists are made on each call, so codes from an earlier load are not carried over.
        mElectionWorkKind = New ArrayList
        mElectionListKind = New ArrayList
        ' c_key is aliased as Value so the loop reads each row by that name, and ORDER BY keeps
        ' the list in ascending code order.
        Dim strSQL As String = "SELECT [c_key]AS[Value] FROM [選挙区分マスタ] ORDER BY [c_key]ASC;"
        Dim datTable As DataTable = Nothing
        Dim intWork As Integer
        Try
            datTable = AppGlobal.DB.GetDataTable(strSQL)
            Dim arrNoPresent As New ArrayList
            If datTable.Rows.Count > 0 Then
                For ii As Integer = 0 To datTable.Rows.Count - 1
                    intWork = GetInteger(datTable.Rows(ii).Item("Value"))
                    ' A row whose key GetInteger returns as Integer.MinValue is skipped rather
                    ' than added as a code.
                    If intWork <> Integer.MinValue Then
                        mElectionWorkKind.Add(intWork)
                    End If
                Next ii
            Else
                ' When the table has no rows, the enum codes 1 to 4 are used instead, so
                ' validation still has a list to work with.
                For Each objElectionKind As ElectionWorkKind In [Enum].GetValues(GetType(ElectionWorkKind))
                    intWork = CInt(objElectionKind)
                    If intWork <> Integer.MinValue Then
                        mElectionWorkKind.Add(intWork)
                    End If
                Next
            End If
        Catch ex As Exception
            ' The failing SQL is passed with the exception so the error box can show which query
            ' failed.
            ShowErrorBox(AppGlobal.User, "データの取得中にエラーが発生しました。", ex, strSQL)
            returnValue = False
        Finally
            If datTable IsNot Nothing Then
                ' The DataTable is disposed in Finally, so it is released whether or not the read
                ' threw.
                datTable.Dispose()
                datTable = Nothing
            End If
        End Try
        ' This is skipped when the first query failed, leaving returnValue False.
        If returnValue Then
            strSQL = "SELECT [c_key]AS[Value] FROM [名簿区分マスタ] ORDER BY [c_key]ASC;"
            datTable = Nothing
            Dim intListWork As Integer
            Try
                datTable = AppGlobal.DB.GetDataTable(strSQL)
                Dim arrNoPresent As New ArrayList
                If datTable.Rows.Count > 0 Then
                    For ii As Integer = 0 To datTable.Rows.Count - 1
                        intListWork = GetInteger(datTable.Rows(ii).Item("Value"))
                        If intListWork <> Integer.MinValue Then
                            mElectionListKind.Add(intListWork)
                        End If
                    Next ii
                Else
                    ' GetValues returns 0, 1, 2, 3, 4 and 9 in value order.
                    For Each objListKind As ElectionListKind In [Enum].GetValues(GetType(ElectionListKind))
                        intListWork = CInt(objListKind)
                        If intListWork <> Integer.MinValue Then
                            mElectionListKind.Add(intListWork)
                        End If
                    Next
                End If
            Catch ex As Exception
                ShowErrorBox(AppGlobal.User, "データの取得中にエラーが発生しました。", ex, strSQL)
                returnValue = False
            Finally
                If datTable IsNot Nothing Then
                    datTable.Dispose()
                    datTable = Nothing
                End If
            End Try
        End If
        ' On any failure, both lists are reset, so a half-filled work-kind list is never kept
        ' beside an empty list-kind list.
        If Not returnValue Then
            mElectionWorkKind = Nothing
            mElectionListKind = Nothing
        End If
        Return returnValue
    End Function

    ''' <summary>
    ''' Appends one preset row per ElectionKind member to the table passed in. It does not check for
    ''' rows that are already there.
    ''' </summary>
    Protected Overrides Sub SetTableDefault(ByRef datTable As System.Data.DataTable)
        Dim strPreFecture As String = String.Empty
        Dim strLocal As String = String.Empty
        If AppGlobal.System IsNot Nothing Then
            strPreFecture = AppGlobal.System.PrefectureName
            strLocal = AppGlobal.System.LocalName
        End If
        Dim typElection As Type = GetType(ElectionKind)
        ' Enum.GetValues returns the members sorted by value, so rows are added in code order 1 to
        ' 18.
        For Each intKubun As Integer In [Enum].GetValues(typElection)
            If intKubun <> Integer.MinValue Then
                Dim row As DataRow = datTable.NewRow
                ' SetAddRowDefault runs first, so the columns set below override whatever it put
                ' in those columns.
                SetAddRowDefault(row)
                ' The code is zero-padded to two characters; for example, 7 becomes "07" and 13
                ' stays "13".
                row.Item("c_key") = intKubun.ToString.PadLeft(2, CChar("0"))
                ' GetName maps the value back to its member name; for example, 10 gives
                ' "SityoTyoutyo".
                row.Item("c_ad") = [Enum].GetName(typElection, intKubun)
                ' Every ElectionKind member has a Case here, so each added row gets c_data,
                ' c_seki, c_wk and c_swk.
                Select Case intKubun
                    Case CInt(ElectionKind.SyuiKosen)
                        row.Item("c_data") = "衆議院小選挙区選出議員選挙"
                        row.Item("c_seki") = "衆議院小選挙区選挙"
                        row.Item("c_wk") = CInt(ElectionWorkKind.Kokusei).ToString
                        row.Item("c_swk") = CInt(ElectionListKind.TuujyouSenkyo).ToString
                    Case CInt(ElectionKind.SyuiHirei)
                        row.Item("c_data") = "衆議院比例代表選出議員選挙"
                        row.Item("c_seki") = "衆議院比例代表選挙"
                        row.Item("c_wk") = CInt(ElectionWorkKind.Kokusei).ToString
                        row.Item("c_swk") = CInt(ElectionListKind.TuujyouSenkyo).ToString
                    Case CInt(ElectionKind.SyuiHosen)
                        row.Item("c_data") = "衆議院小選挙区選出議員補欠選挙"
                        row.Item("c_seki") = "衆議院補欠選挙"
                        row.Item("c_wk") = CInt(ElectionWorkKind.Kokusei).ToString
                        row.Item("c_swk") = CInt(ElectionListKind.TuujyouSenkyo).ToString
                    Case CInt(ElectionKind.SangiKosen)
                        row.Item("c_data") = "参議院選挙区選出議員選挙"
                        row.Item("c_seki") = "参議院選挙区選挙"
                        row.Item("c_wk") = CInt(ElectionWorkKind.Kokusei).ToString
                        row.Item("c_swk") = CInt(ElectionListKind.TuujyouSenkyo).ToString
                    Case CInt(ElectionKind.SangiHirei)
                        row.Item("c_data") = "参議院比例代表選出議員選挙"
                        row.Item("c_seki") = "参議院比例代表選挙"
                        row.Item("c_wk") = CInt(ElectionWorkKind.Kokusei).ToString
                        row.Item("c_swk") = CInt(ElectionListKind.TuujyouSenkyo).ToString
                    Case CInt(ElectionKind.SangiHosen)
                        row.Item("c_data") = "参議院選挙区選出議員補欠選挙"
                        row.Item("c_seki") = "参議院補欠選挙"
                        row.Item("c_wk") = CInt(ElectionWorkKind.Kokusei).ToString
                        row.Item("c_swk") = CInt(ElectionListKind.TuujyouSenkyo).ToString
                    Case CInt(ElectionKind.TodouChiji)
                        row.Item("c_data") = strPreFecture & "知事選挙"
                        row.Item("c_seki") = strPreFecture & "知事選挙"
                        row.Item("c_wk") = CInt(ElectionWorkKind.Todoufukenn).ToString
                        row.Item("c_swk") = CInt(ElectionListKind.TuujyouSenkyo).ToString
                    Case CInt(ElectionKind.TodouKaigiin)
                        row.Item("c_data") = strPreFecture & "議会議員選挙"
                        row.Item("c_seki") = strPreFecture & "議会議員選挙"
                        row.Item("c_wk") = CInt(ElectionWorkKind.Todoufukenn).ToString
                        row.Item("c_swk") = CInt(ElectionListKind.TuujyouSenkyo).ToString
                    Case CInt(ElectionKind.TodouKaiHosen)
                        row.Item("c_data") = strPreFecture & "議会議員補欠選挙"
                        row.Item("c_seki") = strPreFecture & "議会議員補欠選挙"
                        row.Item("c_wk") = CInt(ElectionWorkKind.Todoufukenn).ToString
                        row.Item("c_swk") = CInt(ElectionListKind.TuujyouSenkyo).ToString
                    ' The municipal elections put the local name before the suffix and use the
                    ' Sityousonayori work kind.
                    Case CInt(ElectionKind.SityoTyoutyo)
                        row.Item("c_data") = strLocal & "長選挙"
                        row.Item("c_seki") = strLocal & "長選挙"
                        row.Item("c_wk") = CInt(ElectionWorkKind.Sityousonayori).ToString
                        row.Item("c_swk") = CInt(ElectionListKind.TuujyouSenkyo).ToString
                    Case CInt(ElectionKind.SityoKaigiin)
                        row.Item("c_data") = strLocal & "議会議員選挙"
                        row.Item("c_seki") = strLocal & "議会議員選挙"
                        row.Item("c_wk") = CInt(ElectionWorkKind.Sityousonayori).ToString
                        row.Item("c_swk") = CInt(ElectionListKind.TuujyouSenkyo).ToString
                    ' c_seki is set after c_wk and c_swk here, but it is set on the same row, so
                    ' the result is the same as in the other cases.
                    Case CInt(ElectionKind.SityoHosen)
                        row.Item("c_data") = strLocal & "議会議員補欠選挙"
                        row.Item("c_wk") = CInt(ElectionWorkKind.Sityousonayori).ToString
                        row.Item("c_swk") = CInt(ElectionListKind.TuujyouSenkyo).ToString
                        row.Item("c_seki") = strLocal & "議会議員補欠選挙"
                    Case CInt(ElectionKind.SaikousaiSinsa)
                        row.Item("c_data") = "最高裁判所裁判官国民審査"
                        row.Item("c_seki") = "最高裁判所国民審査"
                        row.Item("c_wk") = CInt(ElectionWorkKind.Kokusei).ToString
                        row.Item("c_swk") = CInt(ElectionListKind.TuujyouSenkyo).ToString
                    ' The committee elections use the municipal work kind, and each one gets its
                    ' own list kind, from 1 for this case to 4 for 土地改良区.
                    Case CInt(ElectionKind.NougyoIinKai)
                        row.Item("c_data") = "農業委員会委員選挙"
                        row.Item("c_seki") = "農業委員会"
                        row.Item("c_wk") = CInt(ElectionWorkKind.Sityousonayori).ToString
                        row.Item("c_swk") = CInt(ElectionListKind.NougyoIinKai).ToString
                    Case CInt(ElectionKind.UmikujyoIinKai)
                        row.Item("c_data") = "海区委員会委員選挙"
                        row.Item("c_seki") = "海区委員会"
                        row.Item("c_wk") = CInt(ElectionWorkKind.Sityousonayori).ToString
                        row.Item("c_swk") = CInt(ElectionListKind.UmikuIinKai).ToString
                    Case CInt(ElectionKind.ZaisankuIinKai)
                        row.Item("c_data") = "財産区委員会委員選挙"
                        row.Item("c_seki") = "財産区委員会"
                        row.Item("c_wk") = CInt(ElectionWorkKind.Sityousonayori).ToString
                        row.Item("c_swk") = CInt(ElectionListKind.ZaisanKuIinKai).ToString
                    Case CInt(ElectionKind.TikoukairyouIinKai)
                        row.Item("c_data") = "土地改良区委員会委員選挙"
                        row.Item("c_seki") = "土地改良区委員会"
                        row.Item("c_wk") = CInt(ElectionWorkKind.Sityousonayori).ToString
                        row.Item("c_swk") = CInt(ElectionListKind.TikouKaiRyou).ToString
                    ' The national vote is the only preset using list kind 9 (TyosaTouhyou), and
                    ' it uses the national work kind.
                    Case CInt(ElectionKind.KokuminTouhyou)
                        row.Item("c_data") = "国民投票"
                        row.Item("c_seki") = "国民投票"
                        row.Item("c_wk") = CInt(ElectionWorkKind.Kokusei).ToString
                        row.Item("c_swk") = CInt(ElectionListKind.TyosaTouhyou).ToString
                End Select
                ' The row is added only after all its columns are set.
                datTable.Rows.Add(row)
            End If
        Next
    End Sub
#End Region

End Class
