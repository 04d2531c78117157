''' <summary>
''' The callers name the backup step after the job they do around it; each of these names runs
''' the backup (d) of the shape, which RestoreParams writes back afterwards.
''' </summary>
Partial Public Class BackupParams

    Public Sub SetColSetParamOnPart(Optional ByVal objShape = Nothing)
        d(objShape)
    End Sub

    Public Sub ExportHmt(Optional ByVal objShape = Nothing)
        d(objShape)
    End Sub

    Public Sub SaveInParameter(Optional ByVal objShape = Nothing)
        d(objShape)
    End Sub

    Public Sub SetNullValue(Optional ByVal objShape = Nothing)
        d(objShape)
    End Sub

End Class
