Partial Public Class マスタ登録_多目的_G_PVH22当日代理補助者

    ''' <summary>
    ''' This screen's dropdown lists polling places from 投票区情報 instead.
    ''' </summary>
    Sub New()
        ' この呼び出しは、Windows フォーム デザイナーで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        PlaceKind = enmPlaceKind.Touhyouku
    End Sub

End Class
