''' <summary>
''' The default scheme of each language, read once from the team database by
''' TryCatchHandler.GetDefaultScheme and cleared by BulkProcessor before each run.
''' </summary>
Module GlobalConsts
    Public VBDefaultScheme As HandlerScheme
    Public VBDefaultSchemeRead As Boolean
    Public CSDefaultScheme As HandlerScheme
    Public CSDefaultSchemeRead As Boolean
End Module
