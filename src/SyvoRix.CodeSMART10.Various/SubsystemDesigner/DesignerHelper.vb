Imports System.Windows.Forms
Imports System.Reflection
Imports System.Runtime.InteropServices
Imports EnvDTE
Imports EnvDTE80
Imports System.ComponentModel.Design.Serialization
Imports System.ComponentModel.Design
Imports SyvoRix.CodeSMART10.Utility

Namespace SubsystemDesigner
''' REQUIRES: Imports CodeSMART.Utility
Public Class DesignerHelper
    ''' <summary>
    '''   gets a property’s type IN:oComponent - a valid IComponent instance, which properties you want to work with
    ''' </summary>
    Default Public ReadOnly Property PropertyType(ByVal oComponent As System.ComponentModel.IComponent, ByVal sProperty As String) As String
        Get
            '     REQUIRES: Imports System.ComponentModel
            Dim sPropertyType As String = ""
            ' A missing property makes the indexer return Nothing, so reading PropertyType throws
            ' and the Catch keeps the empty string. A Nothing component ends the same way.
            Try
                sPropertyType = System.ComponentModel.TypeDescriptor.GetProperties(oComponent)(sProperty).PropertyType.Name
            Catch
            End Try
            ' Callers get "" when the type cannot be found, never an exception.
            Return sPropertyType
        End Get
    End Property
    ''' <summary> Gets an object's property value
    ''' </summary>
    ''' <param name="oComponent"> A COMPONENT designer object</param>
    ''' <param name="sProperty">The required property </param>
    Public Property PropertyValue(ByVal oComponent As System.ComponentModel.IComponent, ByVal sProperty As String) As String
        Get
            '     REQUIRES: Imports System.ComponentModel
            '            OK: Imports VSLangProj80 'Many others may work..
            Dim sValue As String = ""
            Try
                ' GetValue returns Object, and the implicit conversion to String happens inside
                ' the Try. So a missing property, a throwing getter or a failed conversion all
                ' leave "".
                sValue = System.ComponentModel.TypeDescriptor.GetProperties(oComponent)(sProperty).GetValue(oComponent)
            Catch
            End Try
            Return sValue
        End Get
        Set(ByVal Value As String)
            '     REQUIRES: Imports System.ComponentModel
            '            OK: Imports VSLangProj80 'Many others may work..
            Try
                ' The string is handed to SetValue as is, with no TypeConverter, unlike
                ' SetPropertyValue. Any failure is rethrown wrapped in SyvoRixException, while
                ' the getter swallows errors.
                System.ComponentModel.TypeDescriptor.GetProperties(oComponent)(sProperty).SetValue(oComponent, Value)
            Catch ex As Exception
                ' Perhpas original property is not Browsable ???
                Throw New SyvoRixException(ex)
            End Try
        End Set
    End Property

    ''' <summary> Gets an object's property value
    ''' </summary>
    ''' <param name="oComponent"> A COMPONENT designer object</param>
    ''' <param name="sProperty">The required property </param>
    Public Function GetPropertyValue(ByVal oComponent As System.ComponentModel.IComponent, _
                                      ByVal sProperty As String) As String
        '     REQUIRES: Imports System.ComponentModel
        '            OK: Imports VSLangProj80 'Many others may work..
        Dim sValue As String = ""
        ' Same rules as the PropertyValue getter: any failure, including an unknown property name,
        ' returns "".
        Try
            sValue = System.ComponentModel.TypeDescriptor.GetProperties(oComponent)(sProperty).GetValue(oComponent)
        Catch ex As Exception
        End Try

        Return sValue
    End Function

    ''' <summary> Sets an object's property value
    ''' </summary>
    ''' <param name="oComponent"> A COMPONENT designer object</param>
    ''' <param name="sProperty">The required property </param>
    Public Function SetPropertyValue(ByVal oComponent As System.ComponentModel.IComponent, _
                                     ByVal sProperty As String, _
                                     ByVal sValue As String, _
                                     Optional ByVal IfPropIsNameThenRenameThroughSite As Boolean = True) As Boolean
        Try
            ' The name test ignores case and surrounding spaces, so " NAME " also matches. The
            ' component is then renamed through its site rather than through a property
            ' descriptor.
            If IfPropIsNameThenRenameThroughSite AndAlso sProperty.Trim.ToLower.Equals("name") Then
                oComponent.Site.Name = sValue
                Return True
            Else
                Dim _propCollection As System.ComponentModel.PropertyDescriptorCollection = System.ComponentModel.TypeDescriptor.GetProperties(oComponent)
                ' The conversion runs before SetValue, so text that cannot be parsed leaves the
                ' property unchanged and ends in the Catch. Invariant culture means "10.5" for a
                ' Single is read with a period whatever the user's locale.
                Dim objNewValue As Object = _propCollection(sProperty).Converter.ConvertFromInvariantString(sValue) ' Get new value before update
                _propCollection(sProperty).SetValue(oComponent, objNewValue) ' New value set
                ' Success is checked only when a "name" property was set by descriptor. Then True
                ' requires the site name to now equal sValue.
                If IfPropIsNameThenRenameThroughSite OrElse Not sProperty.Trim.ToLower.Equals("name") Then
                    Return True
                Else
                    Return oComponent.Site.Name.Equals(sValue)
                End If
            End If
        Catch
            ' An unknown property (Nothing descriptor), a conversion error or a rejected SetValue
            ' all report False instead of throwing.
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Checks that Componet exists by trying to get property.
    ''' </summary>
    ''' <param name="oComponent"> A COMPONENT designer object</param>
    ''' <param name="sProperty">The required property </param>
    Public Function HasProperty(ByVal oComponent As System.ComponentModel.IComponent, _
                                ByVal sProperty As String) As Boolean
        Try
            ' An unknown name gives a Nothing descriptor and throws here. A property whose getter
            ' throws is also reported as absent.
            Dim sValue As Object = System.ComponentModel.TypeDescriptor.GetProperties(oComponent)(sProperty).GetValue(oComponent)
            Return True
        Catch
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Checks that Componet exists by trying to get BROWSABLE property.
    ''' </summary>
    ''' <param name="oComponent"> A COMPONENT designer object</param>
    ''' <param name="sProperty">The required property </param>
    Public Function HasBrowsableProperty(ByVal oComponent As System.ComponentModel.IComponent, _
                                         ByVal sProperty As String) As Boolean
        Dim oProps As System.ComponentModel.PropertyDescriptorCollection

        Try
            oProps = System.ComponentModel.TypeDescriptor.GetProperties(oComponent)

            Dim sValue As Object = oProps(sProperty).GetValue(oComponent)
            ' The property must exist and be readable before its Browsable attribute is compared
            ' with BrowsableAttribute.Yes. Any failure counts as not browsable.
            Return (oProps(sProperty).Attributes(GetType(System.ComponentModel.BrowsableAttribute)).Equals(System.ComponentModel.BrowsableAttribute.Yes))
        Catch
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Checks that Componet property is browsable
    ''' </summary>
    ''' <param name="oComponent"> A COMPONENT designer object</param>
    ''' <param name="sProperty">The required property </param>
    Public Function IsPropertyBrowsable(ByVal oComponent As System.ComponentModel.IComponent, _
                                        ByVal sProperty As String) As Integer
        ' This returns three states: 1 browsable, 0 not browsable, -1 when the check itself failed
        ' (for example an unknown property).
        Try
            If System.ComponentModel.TypeDescriptor.GetProperties(oComponent)(sProperty).Attributes(GetType(System.ComponentModel.BrowsableAttribute)).Equals(System.ComponentModel.BrowsableAttribute.Yes) Then
                Return 1
            Else
                Return 0
            End If
        Catch
            '   CAN'T CHECK!!!
            Return -1
        End Try
    End Function

    ''' <summary>
    ''' Checks that Componet property is ReadOnly
    ''' </summary>
    ''' <param name="oComponent"> A COMPONENT designer object</param>
    ''' <param name="sProperty">The required property </param>
    Public Function IsPropertyReadOnly(ByVal oComponent As System.ComponentModel.IComponent, _
                                        ByVal sProperty As String) As Boolean
        Try
            ' A failed check returns False, so an unknown property reads as not read-only.
            Return System.ComponentModel.TypeDescriptor.GetProperties(oComponent)(sProperty).Attributes(GetType(System.ComponentModel.ReadOnlyAttribute)).Equals(System.ComponentModel.ReadOnlyAttribute.Yes)
        Catch
            '   CAN'T CHECK!!!
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Checks that DesignerHost exists(?), get it if it does, ELSE set Nothing
    ''' </summary>
    ''' <param name="ActiveWindow"> A EnvDTE.Window to retreive designer object</param>
    ''' <remarks>
    ''' It does this by casting (from EnvDTE.Window.Object To System.ComponentModel.Design.IDesignerHost)
    ''' </remarks>
    Public Overloads Shared Function GetDesignerHost(ByVal ActiveWindow As EnvDTE.Window) As System.ComponentModel.Design.IDesignerHost
        Dim idhDesigner As System.ComponentModel.Design.IDesignerHost = Nothing
        Dim wdwX As EnvDTE.Window
        Dim ActiveWindowObject As Object = Nothing

        ' Every path that does not recognise a designer host returns Nothing.
        GetDesignerHost = Nothing
        '    Try to cast the Winodw's object to the designer object...
        If ActiveWindow Is Nothing Then
            GetDesignerHost = Nothing
            Exit Function
        Else
            Try
                wdwX = ActiveWindow
                ActiveWindowObject = wdwX.Object
                If ActiveWindowObject Is Nothing Then Return GetDesignerHost
                Dim sType As String = ""
                sType = ActiveWindowObject.ToString.ToLower
                ' The host is recognised only by the lower-cased ToString of the window object,
                ' matched against these two type names. Any other window object returns Nothing.
                If sType.Equals("microsoft.visualstudio.designer.host.designerhost") Or sType.Equals("system.componentmodel.design.designerhost") Then
                    idhDesigner = CType(wdwX.Object, System.ComponentModel.Design.IDesignerHost)
                ElseIf TypeName(ActiveWindowObject).ToLower.Equals("htmlwindow") Then
                End If
            Catch
                'NO DESIGNER HOST?
            End Try
            Return idhDesigner
        End If
    End Function

    Private Shared Function GetIDesignerHostFromAspx(ByVal objWindow As EnvDTE.Window) As System.ComponentModel.Design.IDesignerHost
        Const SID_IDESIGNER_HOST As String = "7494682a-37a0-11d2-a273-00c04f8ef4ff"

        GetIDesignerHostFromAspx = Nothing
        Dim htmlX As EnvDTE.HTMLWindow = objWindow.Object
        Dim objHost As Object = htmlX.CurrentTabObject

        ' Query for the designer host as a service  
        Dim oleSvcProvider As Microsoft.VisualStudio.OLE.Interop.IServiceProvider = objHost
        Dim iunkDesignerHost As IntPtr
        Dim guidService As Guid = New Guid(SID_IDESIGNER_HOST)
        Dim iid As Guid = guidService
        Dim hr As Integer = oleSvcProvider.QueryService(guidService, iid, iunkDesignerHost)
        If hr <> 0 Then
            Marshal.ThrowExceptionForHR(hr)
        ElseIf (Not ((iunkDesignerHost.Equals(IntPtr.Zero)))) Then
            Try
                ' Convert it to an IDesignerHost object - try to do an interop cast
                ' first. If that fails, try IUnknown marshaling
                objHost = Marshal.GetObjectForIUnknown(iunkDesignerHost)
                If TypeOf objHost Is IDesignerHost Then
                    Return objHost
                Else
                    ' try to twist the arm of the IDE
                    Dim objCCtnr As Object = objHost.GetType().InvokeMember("ComponentContainer", BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.GetProperty, Nothing, objHost, Nothing)
                    If TypeOf objCCtnr Is IDesignerHost Then
                        Return objCCtnr
                    End If
                End If
            Finally
                ' Release the com_ptr
                Marshal.Release(iunkDesignerHost)
            End Try
        End If
    End Function

    Public Overloads Shared Function GetRootComponent(ByVal desX As System.ComponentModel.Design.IDesignerHost) As System.ComponentModel.IComponent
        Dim objComp As System.ComponentModel.IComponent = Nothing
        Try
            ' A Nothing host or a failing RootComponent call returns Nothing.
            objComp = desX.RootComponent
        Catch
        End Try
        Return objComp
    End Function

    ''' <summary>
    ''' Get currently selected component
    ''' </summary>
    ''' <param name="desX"> A DesignerHost object</param>
    ''' <remarks>
    ''' It does this by using the DesignerHost object IDesignerHost to get the IselectionService 
    ''' </remarks>
    Public Overloads Shared Function GetSelectedComponent(ByVal desX As System.ComponentModel.Design.IDesignerHost) As System.ComponentModel.IComponent
        Dim objComp As System.ComponentModel.IComponent = Nothing

        GetSelectedComponent = Nothing
        Try
            ' The selection service is looked up by assembly-qualified type name. If the service
            ' is missing, PrimarySelection is read from Nothing, which throws, and the result
            ' stays Nothing.
            objComp = CType(desX.GetService(System.Type.GetType("System.ComponentModel.Design.ISelectionService,System")), System.ComponentModel.Design.ISelectionService).PrimarySelection
        Catch
        End Try
        Return objComp
    End Function

    ''' <summary>
    ''' Checks if any component is selected and if so is it the Component oComp 
    ''' </summary>
    ''' <param name="desX"> A DesignerHost object</param>
    ''' <param name="compX">the Component to check is selected</param>
    Public Overloads Shared Function IsSelectedComponent(ByVal desX As System.ComponentModel.Design.IDesignerHost, ByVal compX As System.ComponentModel.IComponent) As Boolean
        '     REQUIRES: Imports System.ComponentModel
        '			Imports System.ComponentModel.Design
        Try
            ' Any failure, including a host without a selection service, reports the component as
            ' not selected.
            Return CType(desX.GetService(System.Type.GetType("System.ComponentModel.Design.ISelectionService,System")), System.ComponentModel.Design.ISelectionService).GetComponentSelected(compX)
        Catch
            Return False
        End Try
    End Function
End Class
End Namespace
