Partial Public Class マスタ登録_多目的_G_PVH21当日不在者代理補助者

    ''' <summary>
    ''' Reception places from 受付場所情報 fill this screen's dropdown.
    ''' </summary>
    Sub New()
        ' この呼び出しは、Windows フォーム デザイナーで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。
        PlaceKind = enmPlaceKind.UketukeBasyo
    End Sub

End Class
