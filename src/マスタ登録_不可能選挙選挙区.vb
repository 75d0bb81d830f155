''' <summary>
''' Supplies the constituency view to the base form by loading constituencies as table rows, marking
''' which election columns each row may use, and translating the check grid between constituency
''' rows and counting rows. Each method reads a fresh Constituency from AppGlobal.DB and returns
''' Nothing when the database is not created or loading fails, reporting failures through
''' ShowErrorBox with the SQL text when the exception carries it.
''' </summary>
Public Class マスタ登録_不可能選挙選挙区
	Inherits マスタ登録_不可能選挙Basis
	'データ（選挙区）を取得して表に出力する（マスタ登録_不可能選挙Basisより呼び出し）----------------------------------
	Protected Overrides Function GetDataShowItems() As CodeItemString()
		GetDataShowItems = Nothing
		If Not AppGlobal.DB.IsCreated() Then
			Exit Function
		End If
		With New Constituency
			Try
				.GetData(AppGlobal.DB)
				GetDataShowItems = .GetConstituencyArray
			Catch ex As MessageDialogErrorException
				ShowErrorBox(AppGlobal.User, "選挙区の情報取得中にエラーが発生しました。", ex, ex.SqlString)
				GetDataShowItems = Nothing
			Catch ex As Exception
				ShowErrorBox(AppGlobal.User, "選挙区の情報取得中にエラーが発生しました。", ex)
				GetDataShowItems = Nothing
			Finally
			End Try
		End With
	End Function

	'指定データ(選挙区)のチェックを全て取得する(マスタ登録_不可能選挙Basisより呼び出し)-----------------------------------------------
	Protected Overrides Function GetShowChecksEnabled() As Boolean(,)
		If Not AppGlobal.DB.IsCreated() Then
			Exit Function
		End If
		' The grid has one row per ShowItems entry and one column per ItemElections entry, and
		' column j is later compared with Elections(j).
		Dim blnReturn(ShowItems.Count() - 1, ItemElections.Count() - 1) As Boolean
		For i As Integer = 0 To ShowItems.Count() - 1
			For j As Integer = 0 To ItemElections.Count() - 1
				blnReturn(i, j) = False
			Next j
		Next i
		Dim Elections() As ElectionKind = AppGlobal.Election.GetElectionArrayKind()
		'管轄区を用いて選挙区ごとの有効な選挙種類を判断する
		With New Constituency
			Try
				.GetData(AppGlobal.DB)
				For i As Integer = 0 To ShowItems.Count() - 1
					'あらかじめ返すべき選挙タイプを選別　2009/12/09
					Dim kindConst	As ElectionKind = .GetConstituencyKind(ShowItems(i).Code)

					For j As Integer = 0 To ItemElections.Count() - 1
						' A constituency whose kind is NONE enables every column; otherwise only
						' the matching column is enabled, so a kind equal to Elections(2) leaves
						' just column 2 True in that row.
						blnReturn(i, j) = (kindConst = ElectionKind.NONE) Or (kindConst = Elections(j))
					Next j
				Next i
				Return blnReturn
			Catch ex As MessageDialogErrorException
				ShowErrorBox(AppGlobal.User, "管轄区の情報取得中にエラーが発生しました。", ex, ex.SqlString)
				Return Nothing
			Catch ex As Exception
				ShowErrorBox(AppGlobal.User, "管轄区の情報取得中にエラーが発生しました。", ex)
				Return Nothing
			Finally
			End Try
		End With
	End Function

	'指定チェックの状態を保存する（マスタ登録_不可能選挙Basisより呼び出し）-------------------------------------------------------------
	Protected Overrides Function ConvertChecks(ByRef bolToShow As Boolean, ByRef bolChecks(,) As Boolean) As Boolean(,)
		'データベースが設定されていなければ値は返さない 2009/12/12
		If Not AppGlobal.DB.IsCreated() Then
			Exit Function
		End If

		Dim bolReturn As Boolean(,)
		' When bolToShow is True, the grid gets one row per constituency built from counting-row
		' checks; when False, it gets one row per counting built from constituency-row checks.
		If bolToShow Then
			ReDim bolReturn(ShowItems.Count() - 1, ItemElections.Count() - 1)
		Else
			ReDim bolReturn(ItemCountings.Count() - 1, ItemElections.Count() - 1)
		End If
		' Cells default to True, so a row with no match below stays fully checked.
		For i As Integer = 0 To UBound(bolReturn, 1)
			For j As Integer = 0 To UBound(bolReturn, 2)
				bolReturn(i, j) = True
			Next j
		Next i

		'管轄区からチェックの入っているべきデータを探しだす-----------------------------------------------------------------------
		With New Constituency
			Try
				Dim ConstituencyCountings() As CodeItemString
				.GetData(AppGlobal.DB)
				For i As Integer = 0 To ShowItems.Count() - 1 '行
					' For each counting listed under constituency i, this finds its position k in
					' ItemCountings and copies one whole row of checks across.
					ConstituencyCountings = .GetConstituencyCounting(ShowItems(i).Code)
					For j As Integer = 0 To ConstituencyCountings.Count() - 1 '行
						For k As Integer = 0 To ItemCountings.Count() - 1
							If ConstituencyCountings(j).Code.Equals(ItemCountings(k).Code) Then
								For m As Integer = 0 To ItemElections.Count() - 1 '列
									If bolToShow Then
										' When a constituency holds several countings, each match
										' overwrites this row, so the last one listed decides.
										bolReturn(i, m) = bolChecks(k, m)
									Else
										bolReturn(k, m) = bolChecks(i, m)
									End If
								Next m
								' Stops at the first ItemCountings entry with the same code.
								Exit For
							End If
						Next k
					Next j
				Next i
			Catch ex As MessageDialogErrorException
				ShowErrorBox(AppGlobal.User, "管轄区の情報取得中にエラーが発生しました。", ex, ex.SqlString)
				Return Nothing
			Catch ex As Exception
				ShowErrorBox(AppGlobal.User, "管轄区の情報取得中にエラーが発生しました。", ex)
				Return Nothing
			Finally
			End Try
		End With
		' Reached only when loading succeeded, and bolChecks itself is not written to.
		ConvertChecks = bolReturn
	End Function
End Class
