Namespace Global.DraraRen

    ''' <summary>
    ''' The Win32 system metric indices under their SM_ names, as FormRestore passes them to
    ''' CSysMetrics.GetMetric; each one is the matching ESysMetric value.
    ''' </summary>
    Public Module AxTypes
        Public Const SM_CXSCREEN As ESysMetric = ESysMetric.eSysMetric_ScreenWidth
        Public Const SM_CYSCREEN As ESysMetric = ESysMetric.eSysMetric_ScreenHeight
        Public Const SM_CXMAXIMIZED As ESysMetric = ESysMetric.eSysMetric_MaximizedWindowWidth
        Public Const SM_CYMAXIMIZED As ESysMetric = ESysMetric.eSysMetric_MaximizedWindowHeight
        Public Const SM_XVIRTUALSCREEN As ESysMetric = ESysMetric.eSysMetric_VirtualScreenLeft
        Public Const SM_YVIRTUALSCREEN As ESysMetric = ESysMetric.eSysMetric_VirtualScreenTop
        Public Const SM_CXVIRTUALSCREEN As ESysMetric = ESysMetric.eSysMetric_VirtualScreenWidth
        Public Const SM_CYVIRTUALSCREEN As ESysMetric = ESysMetric.eSysMetric_VirtualScreenHeight
        Public Const SM_CMONITORS As ESysMetric = ESysMetric.eSysMetric_Monitors
    End Module

End Namespace
