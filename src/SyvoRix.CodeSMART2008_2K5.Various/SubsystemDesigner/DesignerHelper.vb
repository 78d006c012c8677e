' Reads, writes and inspects component properties by name through TypeDescriptor, and finds the
' designer host, root component and current selection for a Visual Studio designer window. The
' property members look up the PropertyDescriptorCollection again on every call, so nothing is
' kept between calls. Most members swallow failures and return a fallback (empty string, False,
' Nothing or -1); only the PropertyValue setter raises, wrapping the error. A caller usually gets
' an IDesignerHost from a window, then the root or selected component from that host, and passes
' the component to the property members.
Imports System.Reflection
Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.Runtime.InteropServices
Imports System.Windows.Forms.Design
Imports System.Drawing.Design

Imports EnvDTE
Imports Microsoft.VisualStudio.OLE.Interop

Imports SyvoRix.CodeSMART2008_2K5.Utility

Namespace SubsystemDesigner

    Public Class DesignerHelper


#Region "Public Properties"

        ''' <summary>
        ''' Default indexed property that gives the short type name of the named property, e.g.
        ''' "Int32" for an Integer property. For an unknown name the collection indexer returns
        ''' Nothing, the resulting exception is swallowed, and the result is an empty string.
        ''' </summary>
        Default Public ReadOnly Property PropertyType(ByVal oComponent As IComponent, ByVal sProperty As String) As String
            Get
                Dim T As PropertyDescriptorCollection = Nothing
                Dim sType As String = ""

                Try
                    T = TypeDescriptor.GetProperties(oComponent)
                    sType = T(sProperty).PropertyType.Name
                Catch
                End Try

                Return sType
            End Get
        End Property

        ''' <summary>
        ''' Get returns an empty string on any failure, including a value that cannot be cast to
        ''' String. Set passes the string unconverted and wraps any failure in SyvoRixException.
        ''' </summary>
        Public Property PropertyValue(ByVal oComponent As IComponent, ByVal sProperty As String) As String
            Get
                Dim T As PropertyDescriptorCollection = Nothing
                Dim sValue As String = ""

                Try
                    T = TypeDescriptor.GetProperties(oComponent)
                    sValue = CType(T(sProperty).GetValue(oComponent), String)
                Catch
                End Try

                Return sValue
            End Get
            Set(ByVal Value As String)
                Dim T As PropertyDescriptorCollection = Nothing

                Try
                    T = TypeDescriptor.GetProperties(oComponent)
                    ' For an unknown property name the indexer returns Nothing, so the caller sees
                    ' a wrapped NullReferenceException rather than a silent no-op.
                    T(sProperty).SetValue(oComponent, Value)
                Catch ex As Exception
                    Throw New SyvoRixException(ex)
                End Try
            End Set
        End Property

#End Region

#Region "Public Methods"

        ''' <summary>
        ''' Does the same lookup as the PropertyValue getter. CType applies Visual Basic string
        ''' conversion, so a numeric value 5 comes back as "5"; a value with no such conversion, or
        ''' a missing property, gives an empty string.
        ''' </summary>
        Public Function GetPropertyValue(ByVal oComponent As IComponent, ByVal sProperty As String) As String
            Dim T As PropertyDescriptorCollection = Nothing
            Dim sValue As String = ""

            Try
                T = TypeDescriptor.GetProperties(oComponent)
                sValue = CType(T(sProperty).GetValue(oComponent), String)
            Catch
            End Try

            Return sValue
        End Function

        ''' <summary>
        ''' Sets a property from text and reports success instead of throwing. When the flag is True
        ''' and the name is "Name" (case and surrounding spaces ignored), the rename goes through
        ''' the component's site; otherwise the text is converted by the property's TypeConverter.
        ''' When the flag is False and the property is Name, the result is whether the site name now
        ''' equals the text.
        ''' </summary>
        Public Function SetPropertyValue(ByVal oComponent As IComponent, _
                                         ByVal sProperty As String, _
                                         ByVal sValue As String, _
                                         Optional ByVal IfPropIsNameThenRenameThroughSite As Boolean = True) As Boolean
            Dim T As PropertyDescriptorCollection = Nothing
            Dim nValue As Object
            Dim bRes As Boolean

            Try
                If (IfPropIsNameThenRenameThroughSite AndAlso sProperty.Trim.ToLower.Equals("name")) Then
                    oComponent.Site.Name = sValue
                Else
                    T = TypeDescriptor.GetProperties(oComponent)
                    ' Invariant-culture conversion turns the text into the property's type, e.g.
                    ' "True" into a Boolean or "10" into an Integer, whatever the user's locale.
                    nValue = T(sProperty).Converter.ConvertFromInvariantString(sValue)
                    T(sProperty).SetValue(oComponent, nValue)
                    If Not IfPropIsNameThenRenameThroughSite AndAlso sProperty.Trim.ToLower.Equals("name") Then
                        If oComponent.Site.Name().Equals(sValue) Then
                            Return True
                        Else
                            Return False
                        End If
                    End If
                End If
                Return True
            Catch
                bRes = False
            End Try

            Return bRes
        End Function

        ''' <summary>
        ''' True only when the property exists and its getter runs without throwing; a property
        ''' whose getter throws is reported as missing.
        ''' </summary>
        Public Function HasProperty(ByVal oComponent As IComponent, ByVal sProperty As String) As Boolean
            Dim T As PropertyDescriptorCollection = Nothing
            Dim oValue As Object
            Dim bRes As Boolean

            Try
                T = TypeDescriptor.GetProperties(oComponent)
                oValue = T(sProperty).GetValue(oComponent)
                bRes = True
            Catch
                bRes = False
            End Try

            Return bRes
        End Function

        ''' <summary>
        ''' Like HasProperty, but the Browsable attribute must also equal BrowsableAttribute.Yes;
        ''' because the value is read first, a throwing getter counts as not browsable.
        ''' </summary>
        Public Function HasBrowsableProperty(ByVal oComponent As IComponent, ByVal sProperty As String) As Boolean
            Dim T As PropertyDescriptorCollection = Nothing
            Dim oValue As Object
            Dim bRes As Boolean

            Try
                T = TypeDescriptor.GetProperties(oComponent)
                oValue = T(sProperty).GetValue(oComponent)
                bRes = T(sProperty).Attributes(GetType(BrowsableAttribute)).Equals(BrowsableAttribute.Yes)
            Catch
                bRes = False
            End Try

            Return bRes
        End Function

        ''' <summary>
        ''' Tri-state browsable check: 1 for browsable, 0 for hidden, -1 when the component or
        ''' property could not be resolved, so callers can tell a missing property from a hidden
        ''' one.
        ''' </summary>
        Public Function IsPropertyBrowsable(ByVal oComponent As IComponent, ByVal sProperty As String) As Integer
            Dim T As PropertyDescriptorCollection = Nothing

            Try
                T = TypeDescriptor.GetProperties(oComponent)
                If T(sProperty).Attributes(GetType(BrowsableAttribute)).Equals(BrowsableAttribute.Yes) Then
                    Return 1
                Else
                    Return 0
                End If
            Catch
                Return -1
            End Try

        End Function

        ''' <summary>
        ''' Writable properties and lookup failures both return False, so this result cannot tell
        ''' them apart.
        ''' </summary>
        Public Function IsPropertyReadOnly(ByVal oComponent As IComponent, ByVal sProperty As String) As Boolean
            Dim T As PropertyDescriptorCollection = Nothing

            Try
                T = TypeDescriptor.GetProperties(oComponent)
                Return T(sProperty).Attributes(GetType(ReadOnlyAttribute)).Equals(ReadOnlyAttribute.Yes)
            Catch
                Return False
            End Try

        End Function

        ''' <summary>
        ''' Returns a designer host only when the window's Object, judged by its lower-cased
        ''' ToString text, matches one of the two designer host type names. Any other window object,
        ''' a Nothing window or object, or an exception gives Nothing.
        ''' </summary>
        Public Shared Function GetDesignerHost(ByVal ActiveWindow As EnvDTE.Window) As IDesignerHost
            Dim desX As IDesignerHost = Nothing
            Dim htmlWindow As EnvDTE.Window
            Dim objHtmlX As Object = Nothing
            Dim desY As IDesignerHost = Nothing

            If (ActiveWindow Is Nothing) Then
                Return desY
            End If
            Try
                htmlWindow = ActiveWindow
                objHtmlX = htmlWindow.Object
                If (objHtmlX Is Nothing) Then
                    Return desY
                End If

                Dim sTemp As String = ""
                sTemp = objHtmlX.ToString.ToLower
                If sTemp.Equals("microsoft.visualstudio.designer.host.designerhost") Or _
                    sTemp.Equals("system.componentmodel.design.designerhost") Then
                    desX = CType(htmlWindow.Object, IDesignerHost)
                ElseIf Not TypeName(objHtmlX).ToLower.Equals("htmlwindow") Then
                Else
                End If

            Catch
            End Try

ExitHere:
            desY = desX
            Return desY
        End Function

        ''' <summary>
        ''' Gets a designer host from an HTML editor window by querying the current tab's COM
        ''' service provider, with one Guid used as both service id and interface id. A failing
        ''' HRESULT is rethrown as an exception and a zero pointer gives Nothing. Otherwise the
        ''' wrapped object is returned directly if it is an IDesignerHost; if not, its
        ''' ComponentContainer property is read through late-bound reflection.
        ''' </summary>
        Private Shared Function GetIDesignerHostFromAspx(ByVal objWindow As EnvDTE.Window) As System.ComponentModel.Design.IDesignerHost

            Dim iRet As Integer
            Dim objComponentContainer As Object = Nothing
            Dim objCurrentTabObjDoc As EnvDTE.HTMLWindow
            Dim desX As IDesignerHost = Nothing

            objCurrentTabObjDoc = CType(objWindow.Object, EnvDTE.HTMLWindow)

            Dim serviceProvider As Microsoft.VisualStudio.OLE.Interop.IServiceProvider
            Dim htmlDocumentX As mshtml.IHTMLDocument2
            Dim pDesignerHost As IntPtr
            Dim serviceX As Guid
            Dim riid As Guid

            Dim objCurrentTabObj As Object : objCurrentTabObj = objCurrentTabObjDoc.CurrentTabObject

            htmlDocumentX = CType(objCurrentTabObj, mshtml.IHTMLDocument2)
            serviceProvider = CType(objCurrentTabObj, Microsoft.VisualStudio.OLE.Interop.IServiceProvider)

            serviceX = New Guid("7494682a-37a0-11d2-a273-00c04f8ef4ff")
            riid = serviceX

            iRet = serviceProvider.QueryService(serviceX, riid, pDesignerHost)

            If iRet <> 0 Then
                Marshal.ThrowExceptionForHR(iRet)
            Else
                If pDesignerHost.Equals(IntPtr.Zero) Then
                Else

                    Try
                        objCurrentTabObj = Marshal.GetObjectForIUnknown(pDesignerHost)
                        If TypeOf objCurrentTabObj Is System.ComponentModel.Design.IDesignerHost Then
                            desX = objCurrentTabObj
                            ' Leaving the Try by GoTo still runs the Finally block, so the pointer
                            ' is released on this path too.
                            GoTo ExitHere
                        End If

                        objComponentContainer = objCurrentTabObj.GetType().InvokeMember("ComponentContainer", BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.GetProperty, Nothing, objCurrentTabObj, Nothing)

                        If TypeOf objComponentContainer Is System.ComponentModel.Design.IDesignerHost Then
                            desX = objComponentContainer
                        End If
                    Finally
                        ' Releases the reference that QueryService handed back; the runtime
                        ' wrapper made by GetObjectForIUnknown holds its own reference, so the
                        ' object stays usable.
                        Marshal.Release(pDesignerHost)
                    End Try
                End If
            End If
ExitHere:

            Return desX
        End Function

        ''' <summary>
        ''' Returns Nothing instead of throwing when the host is Nothing or its RootComponent getter
        ''' fails.
        ''' </summary>
        Public Shared Function GetRootComponent(ByVal desX As IDesignerHost) As IComponent
            Dim objRootComp As IComponent = Nothing

            Try
                objRootComp = desX.RootComponent
            Catch
            End Try

            Return objRootComp
        End Function

        Public Shared Function GetSelectedComponent(ByVal desX As IDesignerHost) As IComponent
            Dim objRetSelComp As IComponent = Nothing
            Dim objSelComp As IComponent = Nothing

            Try
                ' The selection service is found by assembly-qualified type name in the System
                ' assembly. A missing service, or a primary selection that is not an IComponent,
                ' ends as Nothing.
                Dim objSelSvc As ISelectionService = CType(desX.GetService(Type.GetType("System.ComponentModel.Design.ISelectionService,System")), ISelectionService)
                objRetSelComp = CType(objSelSvc.PrimarySelection, IComponent)
            Catch
            End Try

            objSelComp = objRetSelComp

            Return objSelComp
        End Function

        ''' <summary>
        ''' When the lookup fails, control leaves the Catch with no Return, so the function returns
        ''' the Boolean default, False.
        ''' </summary>
        Public Shared Function IsSelectedComponent(ByVal desX As IDesignerHost, ByVal compX As IComponent) As Boolean
            Try
                Dim objSelSvc As ISelectionService = CType(desX.GetService(Type.GetType("System.ComponentModel.Design.ISelectionService,System")), ISelectionService)

                Return objSelSvc.GetComponentSelected(compX)

            Catch
            End Try

        End Function

#End Region

    End Class

End Namespace
