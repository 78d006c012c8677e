Imports DraraRen

Public Structure TryCatchSettings

    ''' <summary>
    ''' Every read below uses this subkey; changing it reads another registry location, so stored
    ''' values fall back to defaults.
    ''' </summary>
    Public Const S_EH_REGKEY As String = "CodeAutomation\Error Handling"

    ' Initial
    Public bInsertCSComments As Boolean  ' не писать в исходный код комменты
    Public bOnlyInEntryPoints As Boolean 'вставлять только в processing-центры
    'Is the application entry point or not? entry point -
    ' это кнопка,критерий,имя макрокоманды, спец-процедура. другими
    ' словами это точка входа в прикладную логику
    ' Entry Points
    Public bInsertInEntryPoints As Boolean ' если нет то пропускать обработку

    'такие процедуры
    Public bEPUseParentScheme As Boolean 'использовать единый
    ' обработчик ошибок для всей обрабатываемой структуры.
    ' Структура - множество вызыванных процедур в иерархии.
    ' Верхом иерархии(головной процедурой) является ввод-процедура
    ' остальные -это подпрограммы, которые она (или последующие вызывают).
    ' При изменении головной процедуры все ей подчиненные так же
    ' будут изменены на сквозную обработку
    Public bEventHandler As Boolean '- обработка встроенных событий
    Public bImplementor As Boolean '- обработка интерфейсов классов
    Public bSubMain As Boolean ' - процедура загрузки
    Public bPublic As Boolean ' - обращаться к публичным методам
    Public bConstructors As Boolean 'обработка конструкторов
    Public bFinalize As Boolean 'обработка деструкторов
    ' NonEntry Points
    Public bInsertInNonEntryPoints As Boolean 'генерировать ли обработку для "промежуточных" процедур
    Public bNEPUseParentScheme As Boolean 'следовать-ли правилам создания обработки в промежуточных процедурах

    '<summary>
    '   Получение значений из реестра
    '</summary>
    '------------------------------------------------
    Public Sub GetFromRegistry(ByVal oApp As DraraRen.CAppSettings)

        ' Every read below falls back to 1 when the value is absent, and 1 converts to True, so
        ' each option starts enabled until a value is stored.
        Dim gs As DraraRen._CAppSettings = oApp
        'Initial
        bInsertCSComments = gs.GetSetting(S_EH_REGKEY, "InsertCSComments", 1)
        bOnlyInEntryPoints = gs.GetSetting(S_EH_REGKEY, "OnlyInEntryPoints", 1)
        'End of Initial


        'Entry Points
        bInsertInEntryPoints = gs.GetSetting(S_EH_REGKEY, "InsertInEntryPointRoutines", 1)
        bEPUseParentScheme = gs.GetSetting(S_EH_REGKEY, "EPUseParentScheme", 1)
        bEventHandler = gs.GetSetting(S_EH_REGKEY, "EventHandler", 1)
        bImplementor = gs.GetSetting(S_EH_REGKEY, "Implementors", 1)
        bSubMain = gs.GetSetting(S_EH_REGKEY, "SubMain", 1)
        bPublic = gs.GetSetting(S_EH_REGKEY, "PublicMethods", 1)
        bConstructors = gs.GetSetting(S_EH_REGKEY, "Constructors", 1)
        bFinalize = gs.GetSetting(S_EH_REGKEY, "FinalizeMethods", 1)
        ' end of entry points
        'Non entry points
        bInsertInNonEntryPoints = gs.GetSetting(S_EH_REGKEY, "InsertInNonEntryPointRoutines", 1)
        bNEPUseParentScheme = gs.GetSetting(S_EH_REGKEY, "NEPUseParentScheme", 1)

        ' This clears only the local reference; the caller's oApp is not affected.
        gs = Nothing
    End Sub


End Structure

''' <summary>
''' This is a value type, so resetting a copy, such as one read from a property or collection,
''' leaves the original unchanged.
''' </summary>
Public Structure HandlerScheme
    Public IsValid As Boolean
    Public HandlerType As HandlerType
    Public Name As String
    Public Header As String
    Public Footer As String

    Public Sub SetInitialData()
        IsValid = False
        HandlerType = HandlerType.NotSpecifiedHandler
        Name = ""
        Header = ""
        Footer = ""
    End Sub

    ''' <summary>
    ''' Skip is valid yet has empty Header and Footer; only HandlerType and Name set it apart.
    ''' </summary>
    Public Sub SetSkipData()
        IsValid = True
        HandlerType = HandlerType.SKIPHandler
        Name = "Skip"
        Header = ""
        Footer = ""
    End Sub

    ''' <summary>
    ''' This differs from SetInitialData only in IsValid: here "not specified" is a valid,
    ''' deliberate state rather than an unloaded record.
    ''' </summary>
    Public Sub SetNotSpecifiedData()
        IsValid = True
        HandlerType = HandlerType.NotSpecifiedHandler
        Name = ""
        Header = ""
        Footer = ""
    End Sub

End Structure
