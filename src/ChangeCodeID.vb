''' <summary>異動事由マスタの番号 (ChangeCode.GetCodeID で CHR00/CHR01/CHR91 になる)。</summary>
''' <remarks>Kind_00, Kind_01 and Kind_91 are second names used by the CHT00 master screen.</remarks>
Public Enum ChangeCodeID As Byte
    資格 = 0
    氏名 = 1
    直近 = 91

    Kind_00 = 資格
    Kind_01 = 氏名
    Kind_91 = 直近
End Enum
