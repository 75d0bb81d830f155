''' <summary>受付画面の状態。</summary>
Public Enum FormAcceptStateKind
    UNINITIALIZE = 0
    INITIALIZE_ERROR
    NODATA
    ''' <summary>
    ''' Barcode search may ask before discarding unaccepted data only in this state.
    ''' </summary>
    DATA
End Enum
