' Reads, writes and inspects the properties of designer components through TypeDescriptor property
' descriptors, and finds the designer host and its selection behind an IDE window. The instance
' members share one pattern: get the component's property collection, look the property up by
' name, and act on its descriptor. Any failure becomes a neutral result such as an empty string,
' False or -1; this includes a name that matches no property, which yields Nothing and then
' throws. Only the PropertyValue setter rethrows. The Shared members work on an IDesignerHost
' instead and return Nothing or False when the host or its selection service cannot be used.
Imports System.ComponentModel.Design
Imports System.ComponentModel
Imports System.Reflection

Imports SyvoRix.Utility

Namespace SubsystemDesigner
Public Class DesignerHelper


    ''' <summary>
    ''' Default property that takes a component and a property name and returns the short name of
    ''' the property's type. For example, it gives "String" for a string property and "Int32" for an
    ''' integer one, and an empty string when the lookup fails.
    ''' </summary>
    Default Public ReadOnly Property PropertyType(ByVal oComponent As System.ComponentModel.IComponent, _
                                                  ByVal sProperty As String) As String

        Get
            Dim properties As PropertyDescriptorCollection = Nothing
            Dim sAnswer As String = ""

            Try
                properties = TypeDescriptor.GetProperties(oComponent)
                sAnswer = properties(sProperty).PropertyType.Name
            Catch ex As Exception

            End Try
            Return sAnswer
        End Get
    End Property


    Public Property PropertyValue(ByVal oComponent As System.ComponentModel.IComponent, _
                                  ByVal sProperty As String) As String

        Get
            Dim properties As PropertyDescriptorCollection = Nothing
            Dim sAnswer As String = ""

            Try
                properties = TypeDescriptor.GetProperties(oComponent)
                ' CStr succeeds only for values Visual Basic can convert to a string. A value of
                ' any other type throws, and the getter returns the empty string.
                sAnswer = CStr(properties(sProperty).GetValue(oComponent))
            Catch ex As Exception

            End Try
            Return sAnswer
        End Get

        Set(ByVal Value As String)
            Dim properties As PropertyDescriptorCollection = Nothing

            Try
                properties = TypeDescriptor.GetProperties(oComponent)
                ' The string is handed to SetValue unconverted, unlike SetPropertyValue, which
                ' converts first, so this suits string-typed properties. Errors are wrapped in
                ' SyvoRixException and rethrown to the caller.
                properties(sProperty).SetValue(oComponent, Value)
            Catch ex As Exception
                Throw New SyvoRixException(ex)
            End Try


        End Set
    End Property

    '===============================================================================
    Public Function GetPropertyValue(ByVal oComponent As System.ComponentModel.IComponent, _
                                     ByVal sProperty As String) As String

        Dim properties As PropertyDescriptorCollection = Nothing
        Dim sAnswer As String = ""

        Try
            properties = TypeDescriptor.GetProperties(oComponent)
            ' Gives the same result as the PropertyValue getter, including the empty string on any
            ' failure.
            sAnswer = CStr(properties(sProperty).GetValue(oComponent))
        Catch ex As Exception

        End Try
        Return sAnswer

    End Function

    '===============================================================================
    Public Function SetPropertyValue(ByVal oComponent As System.ComponentModel.IComponent, _
                                     ByVal sProperty As String, _
                                     ByVal sValue As String) As Boolean

        Dim properties As PropertyDescriptorCollection = Nothing
        Dim oValue As Object

        Try
            ' The name is compared after trimming and lowercasing, so " Name " also matches. It is
            ' set on the component's site, which renames the component in its container, instead
            ' of going through a property descriptor.
            If sProperty.Trim.ToLower.Equals("name") Then
                oComponent.Site.Name = sValue
            Else
                properties = TypeDescriptor.GetProperties(oComponent)
                ' The property's TypeConverter parses the text with the invariant culture, so "12"
                ' becomes the integer 12 for an Int32 property and decimals must use '.'. Text the
                ' converter rejects throws, and the method returns False.
                oValue = properties(sProperty).Converter.ConvertFromInvariantString(sValue)
                properties(sProperty).SetValue(oComponent, oValue)
            End If

            Return True

        Catch ex As Exception

            Return False
        End Try

    End Function

    '===============================================================================
    Public Function HasProperty(ByVal oComponent As System.ComponentModel.IComponent, _
                                ByVal sProperty As String) As Boolean

        Dim properties As PropertyDescriptorCollection = Nothing


        Try
            properties = TypeDescriptor.GetProperties(oComponent)
            ' Reading the value proves both that the name resolved and that the getter works, so a
            ' property whose getter throws is reported as absent.
            Dim oValue As Object = properties(sProperty).GetValue(oComponent)
            Return True
        Catch ex As Exception
            Return False
        End Try

    End Function

    '===============================================================================
    Public Function HasBrowsableProperty(ByVal oComponent As System.ComponentModel.IComponent, _
                                         ByVal sProperty As String) As Boolean

        Dim properties As PropertyDescriptorCollection = Nothing


        Try
            properties = TypeDescriptor.GetProperties(oComponent)
            Dim oValue As Object = properties(sProperty).GetValue(oComponent)
            ' AttributeCollection returns the attribute's default when the property has none, and
            ' BrowsableAttribute defaults to Yes, so a property without the attribute counts as
            ' browsable.
            Return properties(sProperty).Attributes(GetType(BrowsableAttribute)).Equals(BrowsableAttribute.Yes)
        Catch ex As Exception
            Return False
        End Try

    End Function

    '===============================================================================
    Public Function IsPropertyBrowsable(ByVal oComponent As System.ComponentModel.IComponent, _
                                        ByVal sProperty As String) As Integer

        '---------------------------------------------------
        ' Return Values:    -1  -> error
        '                    0  -> no
        '                    1  -> yes
        '---------------------------------------------------

        Dim properties As PropertyDescriptorCollection = Nothing

        Try
            properties = TypeDescriptor.GetProperties(oComponent)
            ' Unlike HasBrowsableProperty, the value is not read here, so a property whose getter
            ' throws still gets 1 or 0 rather than -1.
            If properties(sProperty).Attributes(GetType(BrowsableAttribute)).Equals(BrowsableAttribute.Yes) Then
                Return 1
            Else
                Return 0
            End If

        Catch ex As Exception
            Return -1
        End Try

    End Function

    '===============================================================================
    Public Function IsPropertyReadOnly(ByVal oComponent As System.ComponentModel.IComponent, _
                                       ByVal sProperty As String) As Boolean

        Dim properties As PropertyDescriptorCollection = Nothing

        Try
            properties = TypeDescriptor.GetProperties(oComponent)
            ' Decided from ReadOnlyAttribute alone. A missing property also gives False, so
            ' callers cannot tell it apart from a writable one.
            Return properties(sProperty).Attributes(GetType(ReadOnlyAttribute)).Equals(ReadOnlyAttribute.Yes)
        Catch ex As Exception
            Return False
        End Try

    End Function

    '===============================================================================
    Public Shared Function GetDesignerHost(ByRef ActiveWindow As EnvDTE.Window) As IDesignerHost

        Dim Desx As IDesignerHost = Nothing
        Dim wndX As EnvDTE.Window
        Dim cd As Object = Nothing

        If ActiveWindow Is Nothing Then
            Return Nothing
        End If

        Try
            wndX = ActiveWindow

            ' Window.Object is the window's underlying object. It is cast to a designer host only
            ' when its ToString, lowercased, equals one of the two designer host type names.
            cd = wndX.Object

            If cd Is Nothing Then
                Exit Try
            End If

            Dim sTmp As String = ""

            sTmp = cd.ToString.ToLower
            If sTmp.Equals("microsoft.visualstudio.designer.host.designerhost") Or sTmp.Equals("system.componentmodel.design.designerhost") Then
                Desx = CType(wndX.Object, System.ComponentModel.Design.IDesignerHost)
                Exit Try

            End If

            ' An HTML window leaves the Try with Nothing, the same result as any other object that
            ' is not a designer.
            If TypeName(cd).ToLower.Equals("htmlwindow") Then

                Exit Try

            End If

        Catch ex As Exception
        End Try

        Return Desx

    End Function

    '===============================================================================
    Public Shared Function GetRootComponent(ByVal desX As IDesignerHost) As System.ComponentModel.IComponent

        Dim ComponentX As System.ComponentModel.IComponent
        ComponentX = Nothing

        Try
            ' A Nothing host throws here, and the catch leaves the result as Nothing.
            ComponentX = desX.RootComponent
        Catch ex As Exception
        End Try

        Return ComponentX

    End Function

    '----------------------------------------------------------------------------------------
    Public Shared Function GetSelectedComponent(ByVal desX As IDesignerHost) As System.ComponentModel.IComponent

        Dim Result, ComponentX As System.ComponentModel.IComponent
        ComponentX = Nothing
        Dim oSelectionService As ISelectionService

        Try
            oSelectionService = CType(desX.GetService(System.Type.GetType("System.ComponentModel.Design.ISelectionService,System")), ISelectionService)
            ' Returns Nothing when the host is Nothing, the service cannot be obtained, or the
            ' primary selection is not an IComponent.
            Result = CType(oSelectionService.PrimarySelection, System.ComponentModel.IComponent)

        Catch ex As Exception
        End Try

        Return Result

    End Function

    '----------------------------------------------------------------------------------------
    Public Shared Function IsSelectedComponent(ByVal desX As IDesignerHost, _
                                               ByVal compX As System.ComponentModel.IComponent) As Boolean

        Dim Result As Boolean

        Try

            Dim oSelectionService As ISelectionService
            oSelectionService = CType(desX.GetService(System.Type.GetType("System.ComponentModel.Design.ISelectionService,System")), ISelectionService)

            ' Returns False when the host or service is unusable, because Result keeps its default
            ' value.
            Result = oSelectionService.GetComponentSelected(compX)

        Catch ex As Exception
        End Try

        Return Result
    End Function

End Class
End Namespace
