Module GlobalConsts
	Friend Const CS_HANDLER_PREFIX As String = "// CSEH:" 'must be match to handler scheme prefix
	Friend Const VB_HANDLER_PREFIX As String = "' CSEH:"  'must be match handler scheme prefix

	''' <summary>
	''' Used as the Name of the scheme that SetSkipData produces.
	''' </summary>
	Friend Const S_SKIP As String = "Skip"
	Public VBDefaultScheme As HandlerScheme
	Public VBDefaultSchemeRead As Boolean
	Public CSDefaultScheme As HandlerScheme
	Public CSDefaultSchemeRead As Boolean
End Module

   Public Structure TryCatchSettings
       Public Const S_EH_REGKEY As String = "CodeAutomation\Error Handling"
       Public bInsertCSComments As Boolean
       Public bOnlyInEntryPoints As Boolean
       Public bInsertInEntryPoints As Boolean
       Public bEPUseParentScheme As Boolean
       Public bEventHandler As Boolean
       Public bImplementor As Boolean
       Public bSubMain As Boolean
       Public bPublic As Boolean
       Public bConstructors As Boolean
       Public bFinalize As Boolean
       Public bInsertInNonEntryPoints As Boolean
       Public bNEPUseParentScheme As Boolean

       ''' <summary>
       ''' Fills every flag from the app settings under S_EH_REGKEY, each read passing 1 as the
       ''' third argument; the result is converted to Boolean on assignment, so any nonzero value
       ''' gives True and 0 gives False.
       ''' </summary>
       Public Sub GetFromRegistry(ByVal oApp As CyvaTor.CAppSettings)
           With oApp
               bInsertCSComments = .GetSetting(S_EH_REGKEY, "InsertCSComments", 1)
               bOnlyInEntryPoints = .GetSetting(S_EH_REGKEY, "OnlyInEntryPoints", 1)
               bInsertInEntryPoints = .GetSetting(S_EH_REGKEY, "InsertInEntryPointRoutines", 1)
               bEPUseParentScheme = .GetSetting(S_EH_REGKEY, "EPUseParentScheme", 1)
               bEventHandler = .GetSetting(S_EH_REGKEY, "EventHandler", 1)
               bImplementor = .GetSetting(S_EH_REGKEY, "Implementors", 1)
               bSubMain = .GetSetting(S_EH_REGKEY, "SubMain", 1)
               bPublic = .GetSetting(S_EH_REGKEY, "PublicMethods", 1)
               bConstructors = .GetSetting(S_EH_REGKEY, "Constructors", 1)
               bFinalize = .GetSetting(S_EH_REGKEY, "FinalizeMethods", 1)
               bInsertInNonEntryPoints = .GetSetting(S_EH_REGKEY, "InsertInNonEntryPointRoutines", 1)
               bNEPUseParentScheme = .GetSetting(S_EH_REGKEY, "NEPUseParentScheme", 1)
           End With
       End Sub
   End Structure

''' <summary>
''' As a structure it is copied on assignment, so a scheme taken from VBDefaultScheme or
''' CSDefaultScheme and then changed leaves the global unchanged.
''' </summary>
Public Structure HandlerScheme
	''' <summary>
	''' Only this flag tells SetInitialData and SetNotSpecifiedData apart, because both leave
	''' NotSpecifiedHandler and empty strings.
	''' </summary>
	Public IsValid As Boolean
	Public HandlerType As HandlerType
	Public Name As String
	Public Header As String
	Public Footer As String

	''' <summary>
	''' Resets the scheme to an invalid, empty state.
	''' </summary>
	Public Sub SetInitialData()
		Me.IsValid = False
		Me.HandlerType = HandlerType.NotSpecifiedHandler
		Me.Name = ""
		Me.Header = ""
		Me.Footer = ""
	End Sub

	''' <summary>
	''' Gives a valid scheme with no header or footer text, marked by SKIPHandler and the S_SKIP
	''' name.
	''' </summary>
	Public Sub SetSkipData()
		Me.IsValid = True
		Me.HandlerType = HandlerType.SKIPHandler
		Me.Name = S_SKIP
		Me.Header = ""
		Me.Footer = ""
	End Sub

	''' <summary>
	''' Same values as SetInitialData except that the scheme counts as valid.
	''' </summary>
	Public Sub SetNotSpecifiedData()
		Me.IsValid = True
		Me.HandlerType = HandlerType.NotSpecifiedHandler
		Me.Name = ""
		Me.Header = ""
		Me.Footer = ""
	End Sub
End Structure
