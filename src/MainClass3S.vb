' Declares private coil input and output record fields for MainClass3S.
Partial Public Class MainClass3S

    Private InData As Types.CoilInputData
    Private OutData As Types.CoilOutputData
End Class
