#Region " Imports "
Imports EnvDTE
Imports EnvDTE80
Imports VSLangProj
Imports SyvoRix.CodeSMART10.Globals
Imports System.Windows.Forms
Imports System.Collections.Generic
Imports System.Reflection
#End Region

Partial Friend Class TypeMemberOverride
    Inherits System.Windows.Forms.Form


    Partial Private Class CGenerateCode

#Region " Members "
#End Region

#Region " Helper Functions "

        Private Function AddListItem(ByVal oMember As CBaseMember) As ListViewItem
            'method to add a code element to a list view item

            'define the listviewitem
            Dim lstItmMember As New ListViewItem
            With lstItmMember
                'set text and tag values
                .Tag = oMember.Tag + "_" + oMember.Key
                .Text = oMember.Text

                If Not oMember.CanBeOverriden Then .ForeColor = Color.DarkGray

                ' A member carries either a MemberInfo or a CodeElement, depending on which
                ' InitInfo overload filled it, and the reflection one is checked first. Kinds
                ' other than the three listed keep the item's default image.
                If oMember.AsMemberInfo IsNot Nothing Then
                    Select Case oMember.AsMemberInfo.MemberType
                        Case System.Reflection.MemberTypes.Method
                            .ImageIndex = 1
                        Case System.Reflection.MemberTypes.Property
                            .ImageIndex = 2
                        Case System.Reflection.MemberTypes.Event
                            .ImageIndex = 3
                    End Select 'oMember.AsMemberInfo.MemberType
                Else
                    Select Case oMember.AsCodeElement.Kind
                        Case EnvDTE.vsCMElement.vsCMElementFunction
                            .ImageIndex = 1
                        Case EnvDTE.vsCMElement.vsCMElementProperty
                            .ImageIndex = 2
                        Case EnvDTE.vsCMElement.vsCMElementEventsDeclaration
                            .ImageIndex = 3
                    End Select 'oMember.AsCodeElement.Kind
                End If

                ' Entries of mm_colOverride are looked up as the parent key, a newline, then the
                ' member key, so a member chosen earlier shows ticked again.
                .Checked = mm_colOverride.ContainsKey(oMember.ParentKey + Environment.NewLine + oMember.Key)

            End With 'lstItmMember


            'alright lets add it then
            If oMember.CanBeOverriden Then mm_LST.Items.Add(lstItmMember)
            ' The item is returned whether or not it was added to the list.
            Return lstItmMember
        End Function

        Private Sub SortList()
            'force LST to sort with overload members first
            mm_LST.Sorting = System.Windows.Forms.SortOrder.None
            Dim intItem As Integer
            For intItem = 0 To mm_LST.Items.Count - 1
                ' Prefixing each text with the first character of its Tag, which AddListItem sets
                ' to the member's control letter, makes the ascending sort group rows by kind
                ' before name. For example, a method with text "Dispose()" and a tag starting "e_"
                ' sorts as "eDispose()". Control letters must therefore stay one character long.
                mm_LST.Items(intItem).Text = CStr(mm_LST.Items(intItem).Tag).Substring(0, 1) + mm_LST.Items(intItem).Text
            Next 'intItem

            mm_LST.Sorting = System.Windows.Forms.SortOrder.Ascending
            mm_LST.Sort()
            ' Sorting is switched off again before the prefix is removed. Otherwise the stripped
            ' texts would be re-sorted by name alone and the grouping by kind would be lost.
            mm_LST.Sorting = System.Windows.Forms.SortOrder.None
            'then strip off that first letter that we appended
            For intItem = 0 To mm_LST.Items.Count - 1
                ' Removes exactly the one character added above. This relies on no item being
                ' added or renamed between the two loops.
                mm_LST.Items(intItem).Text = mm_LST.Items(intItem).Text.Substring(1)
            Next 'intItem

        End Sub

        ' Searches all the references within the project to find the type name.
        Private Function FindType(ceX As CodeElement) As Type
            Dim returnValue = DirectCast(Nothing, System.Type)
            Dim tp As Type

            ' 1) First look within the calling assembly.
            Try
                ' The assembly of Boolean is the core library, so framework types such as
                ' System.Object are found here without touching project references.
                ' Assembly.GetType(String) returns Nothing for an unknown name, and any exception
                ' is treated as not found.
                tp = (New [Boolean]()).GetType().Assembly.[GetType](ceX.FullName)
            Catch
                tp = Nothing
            End Try
            If tp IsNot Nothing Then
                ' ASSUMES: We are generating code against types we 'know about' at CODE GENERATION TIME!!
                mm_WorkWithReflection = True
                returnValue = tp
                Return returnValue
            End If

            Dim vsProj As VSLangProj.VSProject
            Try
                ' Only a project whose Object is a VSProject exposes References; for any other
                ' project the search ends with Nothing.
                vsProj = DirectCast(mm_Class.ProjectItem.ContainingProject.Object, VSProject)
            Catch
                returnValue = Nothing
                Return returnValue
            End Try

            Dim asm As [Assembly]

            ' 2) Else look through all the references currently in the project.
            For Each oRef As VSLangProj.Reference In vsProj.References
                Try
                    ' Assembly.LoadFrom keeps each loaded assembly in the current AppDomain. A
                    ' reference that fails to load or lacks the type is skipped, and the first
                    ' match wins.
                    asm = [Assembly].LoadFrom(oRef.Path)
                    tp = asm.[GetType](ceX.FullName)
                Catch
                    tp = Nothing
                End Try
                If tp IsNot Nothing Then
                    Exit For
                End If
            Next

            If tp IsNot Nothing Then
                ' ASSUMES: We are generating code against types we 'know about' at CODE GENERATION TIME!!
                mm_WorkWithReflection = True
                returnValue = tp
                Return returnValue
            End If

            ' Reached only when no reference holds the type; mm_WorkWithReflection is then left
            ' unchanged.
            Return returnValue
        End Function

        Private Sub LoadBase(ByVal oType As Type, ByVal nodType As TreeNode)
            'load a base class
            ' Code as main object into tree
            ' Tag as key for class
            ' CBase going into the hash for key

            Dim cb As CBase
            Dim nodBase As TreeNode

            ' Recursion ends at a type with no BaseType, such as System.Object or an interface.
            Dim tp = oType.BaseType

            If tp Is Nothing Then Exit Sub
            cb = New CBase
            ' The base key is built from the parent node's Tag, so the same type reached through
            ' different chains gets different keys.
            cb.InitInfo(tp, nodType.Tag.ToString(), mm_bUseFullName)

            Try
                ' If the tree node cannot be added, the base is neither registered in mm_colBases
                ' nor walked further up.
                nodBase = AddNode(nodType, cb.Key, cb.Text)
            Catch
                nodBase = Nothing
            End Try

            'recursively load base controls of this base control...
            If nodBase IsNot Nothing Then
                ' Hashtable.Add throws if a base with this key is already present. Keys stay
                ' unique along one chain because each includes its parent's key.
                mm_colBases.Add(cb.Key, cb)
                LoadBaseAndInterfaces(tp, nodBase)
            End If
        End Sub

        Private Sub LoadInterfaces(ByVal oType As Type, ByVal nodCodeEl As TreeNode)
        End Sub

        Private Sub LoadBaseAndInterfaces(ByVal oType As Type, ByVal nodType As TreeNode)
            'this sub simply calls loadBase and load interfaces.. Its just cleaner
            'and prevents the code from looking too nestled
            If oType Is Nothing Then Exit Sub
            LoadBase(oType, nodType)
            LoadInterfaces(oType, nodType)
        End Sub
#End Region

#Region " Other Members "
        Public Property UseFullName() As Boolean
            Get
                Return mm_bUseFullName
            End Get
            Set(ByVal Value As Boolean)
                mm_bUseFullName = Value
            End Set
        End Property
#End Region

#Region " SubClasses "
        ''' <summary>
        ''' One base type. Exactly one of m_ceBase and m_tpBase is set, depending on which InitInfo
        ''' overload ran; the other stays Nothing.
        ''' </summary>
        Private Class CBase
            'instance of base control

            Dim m_strText As String = "" 'base control type
            Dim m_strTag As String = "" 'abbreviated base control type
            Dim m_colMembers As Hashtable 'hash table of base members we will display
            Dim m_strKey As String = "" 'base key

            Dim m_ceBase As EnvDTE.CodeElement            '*** Only set when looking at same project class or interface base
            Dim m_tpBase As System.Type                   '*** Only set when looking at .NET Framework class or interface base

            Public Sub New()
                'just define the defaults to blank
            End Sub

            Dim m_bUseFullName As Boolean
            Public Property UseFullName() As Boolean
                Get
                    Return m_bUseFullName
                End Get
                Set(ByVal Value As Boolean)
                    m_bUseFullName = Value
                End Set
            End Property

            Public ReadOnly Property Base_AsCodeEl() As EnvDTE.CodeElement
                Get
                    Return m_ceBase
                End Get
            End Property
            Public ReadOnly Property Base_AsType() As System.Type
                Get
                    Return m_tpBase
                End Get
            End Property

            Public Property Key() As String
                Get
                    Return m_strKey
                End Get
                Set(ByVal Value As String)
                    m_strKey = Value
                End Set
            End Property
            Public Property Members() As Hashtable 'hash table of members
                Get
                    Return m_colMembers
                End Get
                Set(ByVal Value As Hashtable)
                    m_colMembers = Value
                End Set
            End Property

            Public Property Tag() As String
                Get
                    Return m_strTag
                End Get
                Set(ByVal Value As String)
                    m_strTag = Value
                End Set
            End Property

            Public Property Text() As String
                Get
                    Return m_strText
                End Get
                Set(ByVal Value As String)
                    m_strText = Value
                End Set
            End Property

            Public Overloads Sub InitInfo(ByVal oBase As EnvDTE.CodeElement, _
                                          ByVal ParentKey As String, _
                                          ByVal UseFullName As Boolean)
                'code to init the info from the code element
                m_ceBase = oBase

                'with this code element get all its basic info
                m_strKey = EnvDTEHelper.GetKey(m_ceBase, ParentKey)
                m_strTag = EnvDTEHelper.GetControlLetter(m_ceBase)
                m_strText = EnvDTEHelper.GetText(m_ceBase, UseFullName)
                ' The interface flag tells GetBaseMembers that the parent is an interface.
                m_colMembers = EnvDTEHelper.GetBaseMembers(m_ceBase, _
                                        m_strKey, _
                                        m_ceBase.Kind = vsCMElement.vsCMElementInterface)

            End Sub

            Public Overloads Sub InitInfo(ByVal oBase As System.Type, _
                                          ByVal ParentKey As String, _
                                          ByVal UseFullName As Boolean)
                'code to init the info from the type
                m_tpBase = oBase

                'with this type get all its basic info
                m_strKey = ReflectionHelper.GetKey(m_tpBase, ParentKey)
                m_strTag = ReflectionHelper.GetControlLetter(m_tpBase)
                m_strText = ReflectionHelper.GetText(m_tpBase, UseFullName)
                m_colMembers = ReflectionHelper.GetBaseMembers(m_tpBase, _
                                        m_strKey, _
                                        m_tpBase.IsInterface)
            End Sub
        End Class

        ''' <summary>
        ''' One member of a base type. As with CBase, InitInfo sets only one of m_ceMember and
        ''' m_miMember, and CanBeOverriden and HasOverloads are computed once there.
        ''' </summary>
        Private Class CBaseMember
            'instance of base member

            Dim m_bHasOverloads As Boolean 'does it have overloads
            Dim m_bCanBeOverriden As Boolean 'can this member be overriden

            Dim m_strParentKey As String = "" 'the key of the parent
            Dim m_strText As String = "" 'text for list view
            Dim m_strTag As String = "" 'tag, abbreviated text giving the type of element
            Dim m_strKey As String = "" 'base key for member

            Dim m_ceMember As EnvDTE.CodeElement         '*** Only set for project code element member (property, method, or event)
            Dim m_miMember As System.Reflection.MemberInfo  '*** Only set for .NET Framework code element member (property, method, or event)

            Public Sub New()
                'just define some default values
            End Sub

            Public Overloads Sub InitInfo(ByVal oMember As EnvDTE.CodeElement, _
                                          ByVal ceBase As EnvDTE.CodeElement, _
                                          ByVal ParentKey As String)
                'this is the main function that is used for getting all the information
                'that this object will have

                m_ceMember = oMember
                m_strKey = EnvDTEHelper.GetKey(m_ceMember, ParentKey)
                m_strParentKey = ParentKey
                m_bCanBeOverriden = EnvDTEHelper.CanBeOverriden(m_ceMember)
                m_bHasOverloads = EnvDTEHelper.HasOverloads(oMember, ceBase)
                m_strTag = EnvDTEHelper.GetControlLetter(m_ceMember)
                ' Member text always uses the short form; UseFullName applies only to base types.
                m_strText = EnvDTEHelper.GetText(m_ceMember, False)
            End Sub

            Public Overloads Sub InitInfo(ByVal oMember As System.Reflection.MemberInfo, _
                                          ByVal tpBase As System.Type, _
                                          ByVal ParentKey As String)
                m_miMember = oMember
                m_strKey = ReflectionHelper.GetKey(m_miMember, ParentKey)
                m_strParentKey = ParentKey
                m_bCanBeOverriden = ReflectionHelper.CanBeOverriden(m_miMember)
                m_bHasOverloads = ReflectionHelper.HasOverloads(oMember, tpBase)
                m_strTag = ReflectionHelper.GetControlLetter(m_miMember)
                m_strText = ReflectionHelper.GetText(m_miMember)
            End Sub

            Public Property AsCodeElement() As EnvDTE.CodeElement
                Get
                    Return m_ceMember
                End Get
                Set(ByVal value As EnvDTE.CodeElement)
                    m_ceMember = value
                End Set
            End Property
            Public Property AsMemberInfo() As System.Reflection.MemberInfo
                Get
                    Return m_miMember
                End Get
                Set(ByVal value As System.Reflection.MemberInfo)
                    m_miMember = value
                End Set
            End Property

            Public Property Key() As String
                Get
                    Return m_strKey
                End Get
                Set(ByVal Value As String)
                    m_strKey = Value
                End Set
            End Property

            Public Property Tag() As String
                Get
                    Return m_strTag
                End Get
                Set(ByVal Value As String)
                    m_strTag = Value
                End Set
            End Property
            Public Property Text() As String
                Get
                    Return m_strText
                End Get
                Set(ByVal Value As String)
                    m_strText = Value
                End Set
            End Property

            Public Property ParentKey() As String
                Get
                    Return m_strParentKey
                End Get
                Set(ByVal Value As String)
                    m_strParentKey = Value
                End Set
            End Property

            Public Property CanBeOverriden() As Boolean
                Get
                    Return m_bCanBeOverriden
                End Get
                Set(ByVal Value As Boolean)
                    m_bCanBeOverriden = Value
                End Set
            End Property

            Public Property HasOverloads() As Boolean
                Get
                    Return m_bHasOverloads
                End Get
                Set(ByVal Value As Boolean)
                    m_bHasOverloads = Value
                End Set
            End Property
        End Class

        Partial Private Class EnvDTEHelper
            ''' <summary>
            ''' Get a commented and decorated source code body for the specified member.
            ''' </summary>
            ''' <param name="oMember">The specified member.</param>
            ''' <param name="sKey">The key for the member to be entered into the returned body.</param>
            ''' <param name="sParentKey">The parent key for the member to be entered into the returned body.</param>
            ''' <param name="LangType">The language to provide the code body of.</param>
            Public Shared Function GetFullBody(ByVal oMember As CBaseMember, ByVal sKey As String, ByVal sParentKey As String, ByVal LangType As ELanguageType) As String
                Dim sXMLComment As String : Dim sDef As String = ""
                Dim sAccess As String = "" : Dim sModifier As String = "" : Dim sName As String = "" : Dim sParams As String = "" : Dim sRetType As String = "" : Dim sBody As String = ""

                Dim cx As EnvDTE.CodeElement = oMember.AsCodeElement

                ' Only the XML comment and the choice between the VB and C# layouts below follow
                ' LangType. Access, modifiers, return type, parameters and body come from
                ' CGenerateCode.mm_LangType.
                sXMLComment = GetTheXMLComment(cx, LangType)

                sAccess = GetAccessString(cx, CGenerateCode.mm_LangType)

                sModifier = GetModifierString(sParentKey, sKey, oMember.CanBeOverriden, oMember.HasOverloads, CGenerateCode.mm_LangType)

                ' Get the return type specific information.
                sRetType = GetReturnTypeString(cx, CGenerateCode.mm_LangType)

                ' Get chunks of specific decorated information.
                sParams = GetParamsString(cx, CGenerateCode.mm_LangType)
                sBody = GetBodyString(cx, sRetType, CGenerateCode.mm_LangType)
                sName = cx.Name

                If LangType = ELanguageType.eltVBasic Then
                    Select Case cx.Kind
                        ' Event declarations take the same layout as methods.
                        Case vsCMElement.vsCMElementFunction, vsCMElement.vsCMElementEventsDeclaration
                            ' For a Sub, sRetType holds the keyword itself and is written where Function
                            ' would otherwise go.
                            If sRetType.Trim().Equals("Sub") Then
                                sDef = sXMLComment + sAccess + sModifier + sRetType + sName + "(" + sParams + ")" + Environment.NewLine _
                                   + sBody + Environment.NewLine _
                                   + "End Sub"
                            Else
                                sDef = sXMLComment + sAccess + sModifier + "Function " + sName + "(" + sParams + ") As " + sRetType + Environment.NewLine _
                                   + sBody + Environment.NewLine _
                                   + "End Function"
                            End If
                        Case vsCMElement.vsCMElementProperty
                            Dim pX As CodeProperty = DirectCast(cx, CodeProperty)
                            Dim bGetterExists As Boolean
                            Dim bSetterExists As Boolean
                            Try
                                ' Reading Getter or Setter can throw; an exception is taken to
                                ' mean the accessor is absent.
                                bGetterExists = (pX.Getter IsNot Nothing)
                            Catch
                                bGetterExists = False
                            End Try
                            Try
                                bSetterExists = (pX.Setter IsNot Nothing)
                            Catch
                                bSetterExists = False
                            End Try
                            ' Only the getter receives the body sBody, and a generated setter is left
                            ' empty. When neither accessor is found, sDef stays empty.
                            If bGetterExists And bSetterExists Then
                                sDef = sXMLComment + sAccess + sModifier + "Property " + sName + "() As " + sRetType + Environment.NewLine _
                                   + "Get" + Environment.NewLine _
                                   + sBody + Environment.NewLine _
                                   + "End Get" + Environment.NewLine _
                                   + "Set (Value As " + sRetType + ")" + Environment.NewLine + Environment.NewLine _
                                   + "End Set" + Environment.NewLine _
                                   + "End Property"
                            ElseIf bGetterExists Then
                                sDef = sXMLComment + sAccess + sModifier + "ReadOnly Property " + sName + "() As " + sRetType + Environment.NewLine _
                                   + "Get" + Environment.NewLine _
                                   + sBody + Environment.NewLine _
                                   + "End Get" + Environment.NewLine _
                                   + "End Property"
                            ElseIf bSetterExists Then
                                sDef = sXMLComment + sAccess + sModifier + "WriteOnly Property " + sName + "() As " + sRetType + Environment.NewLine _
                                   + "Set (Value As " + sRetType + ")" + Environment.NewLine + Environment.NewLine _
                                   + "End Set" + Environment.NewLine _
                                   + "End Property"
                            End If
                    End Select
                Else ' C#
                    Select Case cx.Kind
                        Case vsCMElement.vsCMElementFunction, vsCMElement.vsCMElementEventsDeclaration
                            sDef = sXMLComment + sAccess + sModifier + sRetType + sName + "(" + sParams + ")" + Environment.NewLine _
                               + "{" + Environment.NewLine _
                               + sBody + Environment.NewLine _
                               + "}"
                        Case vsCMElement.vsCMElementProperty
                            Dim pX As CodeProperty = DirectCast(cx, CodeProperty)
                            Dim bGetterExists As Boolean
                            Dim bSetterExists As Boolean
                            Try
                                bGetterExists = (pX.Getter IsNot Nothing)
                            Catch
                                bGetterExists = False
                            End Try
                            Try
                                bSetterExists = (pX.Setter IsNot Nothing)
                            Catch
                                bSetterExists = False
                            End Try
                            ' C# properties are written without parentheses. IIf returns Object
                            ' and evaluates both branches, hence ToString, and only the get block
                            ' receives sBody.
                            sDef = sXMLComment + sAccess + sModifier + sRetType + sName + Environment.NewLine _
                               + "{" + Environment.NewLine _
                               + IIf(bGetterExists, "get" + Environment.NewLine _
                                                  + "{" + Environment.NewLine _
                                                  + sBody + Environment.NewLine _
                                                  + "}" + Environment.NewLine, "").ToString _
                               + IIf(bSetterExists, "set" + Environment.NewLine _
                                                  + "{" + Environment.NewLine _
                                                  + "}" + Environment.NewLine, "").ToString _
                               + "}"
                    End Select
                End If

                ' Any kind other than a method, an event declaration or a property returns an
                ' empty string.
                GetFullBody = sDef
            End Function

            ''' <summary>
            ''' Separates the full name, the member text and the parent key inside a member key.
            ''' </summary>
            Private Const m_Sep As String = "___"

            ''' <summary>
            ''' * define the code gen key so later you can use this to generate code 
            ''' - the issue here is that we have CodeElements from different classes from the same project, 
            ''' or classes from the same project and classes of the same name from different projects 
            ''' so we need to have ways of referencing class level info 
            ''' for this we will define the key for all class level members as: 
            ''' [Project name]_[Full name]___[Member text]___[Parent class key] 
            ''' </summary>
            ''' <param name="ceX">class level member</param>
            ''' <param name="ParentKey">parent class key</param>
            ''' <returns>key as defined above</returns>
            Public Shared Function GetKey(ByVal ceX As CodeElement, ByVal ParentKey As String) As String
                Dim sProjectName As String = ""
                Dim sMemberKey As String = ""

                'give it a project name before the fullname, so that if both given objects are from the 
                'same project the objects fullname will make this key unique
                'but if the objects are from different projects, then the project name will make it 
                'unique
                '
                'this will make the name affect by the rename feature in VS, but since when code gen happen 
                'it recalcs the location and lN, then this should not be an issue 
                '
                'actually this case should not be causing us an issue since method calls never reference other
                'projects methods since its invalid

                'try to get the project name.. only way to do this is using try now
                Try
                    sProjectName = ceX.ProjectItem.ContainingProject.Name
                Catch
                    'ignore since we will just use a "" default value
                End Try
                'build the string
                If sProjectName.Length = 0 Then 'if ceX is from a project created on the fly and not stored in a project, don't use sProjectName in the key.
                    ' When no project name can be read, the key starts directly with the full
                    ' name. With project App, full name N.C.M, text M and parent key K, the key is
                    ' App_N.C.M___M___K; without a project it is N.C.M___M___K.
                    sMemberKey = ceX.FullName
                Else
                    sMemberKey = ceX.ProjectItem.ContainingProject.Name + "_" + ceX.FullName
                End If

                ' Overloads share one FullName, so the prototype text from GetText is what keeps
                ' their keys apart. If Prototype fails and GetText falls back to the bare name,
                ' two overloads get the same key and Hashtable.Add in GetBaseMembers throws.
                sMemberKey += m_Sep + GetText(ceX) + m_Sep + ParentKey

                GetKey = sMemberKey
            End Function

            ''' <summary>
            ''' For methods and properties the text is the EnvDTE prototype with parameter names and
            ''' types, so overloads of one name get different texts. If Prototype throws or returns
            ''' empty, the bare name is used.
            ''' </summary>
            Public Shared Function GetText(ByVal ceX As CodeElement, _
                                           Optional ByVal UseFullName As Boolean = False) As String
                'returns text that can be displayed for a member
                Dim sText As String = ""

                Select Case ceX.Kind
                    Case vsCMElement.vsCMElementClass 'if its a class get the full name
                        If UseFullName Then
                            sText = ceX.FullName
                        Else
                            sText = ceX.Name
                        End If
                    Case vsCMElement.vsCMElementInterface 'if its an interface get the full name
                        If UseFullName Then
                            sText = ceX.FullName
                        Else
                            sText = ceX.Name
                        End If
                    Case vsCMElement.vsCMElementFunction : Dim f As CodeFunction
                        f = ceX
                        Try
                            sText = f.Prototype(vsCMPrototype.vsCMPrototypeParamNames Or _
                                             vsCMPrototype.vsCMPrototypeParamTypes)
                        Catch : End Try
                        If sText.Length = 0 Then sText = ceX.Name 'just in case something fails
                    Case vsCMElement.vsCMElementProperty : Dim p As CodeProperty
                        p = ceX
                        Try
                            sText = p.Prototype(vsCMPrototype.vsCMPrototypeParamNames Or _
                                             vsCMPrototype.vsCMPrototypeParamTypes)
                        Catch : End Try
                        If sText.Length = 0 Then sText = ceX.Name 'just in case something fails
                    Case Else
                        sText = ceX.Name
                End Select

                GetText = sText
            End Function

            Public Shared Function GetControlLetter(ByVal ceX As CodeElement) As String
                'returns the control letter (abbreviated tag) for this code element

                Dim sLetter As String = ""

                Select Case ceX.Kind
                    ' The letter decides the order of kinds in the list: a class (a) before a
                    ' method (e), a method before a property (f), a property before an event
                    ' declaration (g). Namespaces, parameters, attributes and unlisted kinds get
                    ' an empty string.
                    Case vsCMElement.vsCMElementClass : sLetter = "a"
                    Case vsCMElement.vsCMElementInterface : sLetter = "b"
                    Case vsCMElement.vsCMElementStruct : sLetter = "c"
                    Case vsCMElement.vsCMElementEnum : sLetter = "d"
                    Case vsCMElement.vsCMElementFunction : sLetter = "e"
                    Case vsCMElement.vsCMElementProperty : sLetter = "f"
                    Case vsCMElement.vsCMElementEventsDeclaration : sLetter = "g"
                    Case vsCMElement.vsCMElementEvent : sLetter = "h"
                    Case vsCMElement.vsCMElementDelegate : sLetter = "i"
                    Case vsCMElement.vsCMElementVariable : sLetter = "j"
                    Case vsCMElement.vsCMElementOther : sLetter = "z"
                    Case vsCMElement.vsCMElementNamespace
                    Case vsCMElement.vsCMElementParameter
                    Case vsCMElement.vsCMElementAttribute
                End Select

                GetControlLetter = sLetter
            End Function

            Public Shared Function GetBaseMembers(ByVal ceBase As CodeElement, _
                                                  ByVal sBaseKey As String, _
                                                  ByVal bParentIsInterface As Boolean) As Hashtable
                'returns a hash table of CBaseMember objects for the given base class


                'code objects for working with, once we find the type of base object we define
                'which set we want
                Dim v As CodeElements = Nothing
                Dim cev As CodeElement
                Dim cex As CodeElement = ceBase

                ' Returns Nothing, not an empty table, when there is no base or its members cannot
                ' be read, so callers must test the result for Nothing.
                If cex Is Nothing Then Return Nothing

                Try
                    ' ceBase must be a class or an interface: any other kind leaves v as Nothing.
                    If cex.Kind = vsCMElement.vsCMElementClass Then
                        Dim ccX As CodeClass = cex
                        v = ccX.Members
                    ElseIf cex.Kind = vsCMElement.vsCMElementInterface Then
                        Dim ciX As CodeInterface = cex
                        v = ciX.Members
                    End If
                Catch
                    Return Nothing
                End Try

                Dim colX As New Hashtable
                Dim cbm As CBaseMember

                Dim iX As Integer
                ' EnvDTE CodeElements collections are indexed from 1, hence the loop bounds.
                For iX = 1 To v.Count
                    cev = v.Item(iX)

                    ' Only methods, properties and event declarations are kept; every other kind
                    ' of member is skipped.
                    Select Case cev.Kind
                        Case EnvDTE.vsCMElement.vsCMElementFunction 'If its a method process it
                            'function sub
                        Case EnvDTE.vsCMElement.vsCMElementProperty 'If its a property process it
                            'property
                        Case EnvDTE.vsCMElement.vsCMElementEventsDeclaration 'If its an event process it
                            'Event

                        Case Else
                            Continue For
                    End Select

                    If Not bParentIsInterface Then
                        If CanBeOverriden(cev) Then
                            'good... do nothing
                        Else
                            'we don't care
                        End If
                    End If

                    cbm = New CBaseMember
                    cbm.InitInfo(cev, _
                               ceBase, _
                               sBaseKey)

                    ' Hashtable.Add throws on a duplicate key, so every key built by GetKey must
                    ' be unique within one base. Members that cannot be overridden are added too;
                    ' they are only kept out of the list view in AddListItem.
                    colX.Add(cbm.Key, cbm)

                Next 'iX

                Return colX
            End Function

            Public Shared Function CanBeOverriden(ByVal ceX As CodeElement) As Boolean
                'returns true if the given member can be overriden

                'NOTE: we MUST return false if the given code element
                'does not have code access and bodies, (such as class object)
                'because we don't want this to be used for generating a class level object.
                'if the object is a method or has a body then we know its class level and
                'we won't have to worry about copmiler directives

                'the get and set body are good enough for determining if the given member
                'can be overriden since private members will have neither and the other
                'access methods will have at least one.

                'this pair is also neccesary for situations where the property does not have a 
                'get method or something. this happens for properties of base sub classes in VB code
                'that we have no true source body for and we properly can not override.
                'this situation make for the most sense for when getting the bases of a class 
                'whose source we do not have, since we can not get a refrence to the className.vb file to 
                'generate CodeElements for that specific class

                Dim cX As CodeFunction = Nothing
                ' Any kind other than a method or property, and any exception while reading
                ' access, yields False.
                CanBeOverriden = False

                Select Case ceX.Kind
                    Case EnvDTE.vsCMElement.vsCMElementFunction
                        cX = ceX
                    ' A property is judged by its getter, or by its setter when no getter can be
                    ' read.
                    Case EnvDTE.vsCMElement.vsCMElementProperty
                        Dim pX = DirectCast(ceX, EnvDTE.CodeProperty)
                        Try
                            cX = pX.Getter
                        Catch
                            'do nothing on purpose
                        Finally
                            If cX Is Nothing Then
                                Try
                                    cX = pX.Setter
                                Catch
                                    'do nothing on purpose
                                End Try
                            End If
                        End Try
                End Select

                If cX IsNot Nothing Then
                    Try
                        ' Only overridable instance members that are Public, Protected or Protected
                        ' Friend qualify; Friend, Private, non-virtual and all Shared members do not.
                        If cX.IsShared = False AndAlso _
                           (cX.OverrideKind And (vsCMOverrideKind.vsCMOverrideKindAbstract Or vsCMOverrideKind.vsCMOverrideKindVirtual Or vsCMOverrideKind.vsCMOverrideKindOverride)) <> 0 AndAlso _
                           (cX.OverrideKind And vsCMOverrideKind.vsCMOverrideKindSealed) = 0 AndAlso _
                           (cX.Access = vsCMAccess.vsCMAccessPublic Or _
                           cX.Access = vsCMAccess.vsCMAccessProtected Or _
                           cX.Access = vsCMAccess.vsCMAccessProjectOrProtected) Then
                            CanBeOverriden = True
                        End If
                    Catch : End Try
                End If
            End Function

            Public Shared Function HasOverloads(ByVal ceX As CodeElement, _
                                                ByVal ceBase As CodeElement) As Boolean
                'returns true if given member overloads
                ' If the given prototype does not match the given base class's prototype
                '  and they have the same name then we have another that overload it
                'there is a possiblity that we may find more then one overload of a given
                'function this is ok because if we do it don't want to mark it as overloaded
                'since we should have done this before anyway

                Dim cX As CodeFunction = Nothing
                Dim colM As CodeElements 'possible colm of base members
                Dim cevB As CodeElement 'current base member checking
                Dim sA As String = ""
                Dim sB As String = ""

                HasOverloads = False

                'we only want to deal with VB code.. C# does not overload different members
                Try
                    ' Only VB marks overloads. For C#, or when the language cannot be read, the
                    ' result is False.
                    If mm_LangType <> ELanguageType.eltVBasic Then
                        HasOverloads = False
                        Exit Function
                    End If
                Catch
                    HasOverloads = False
                    Exit Function
                End Try

                Select Case ceX.Kind
                    Case EnvDTE.vsCMElement.vsCMElementFunction
                        cX = ceX
                    Case EnvDTE.vsCMElement.vsCMElementProperty
                        Dim pX = DirectCast(ceX, EnvDTE.CodeProperty)
                        Try
                            cX = pX.Getter
                        Catch
                            'do nothing on purpose
                        Finally
                            If cX Is Nothing Then
                                Try
                                    cX = pX.Setter
                                Catch
                                    'do nothing on purpose
                                End Try
                            End If
                        End Try
                End Select

                ' Kinds other than methods and properties, and properties with no readable
                ' accessor, are never marked as overloaded.
                If cX Is Nothing Then
                    HasOverloads = False
                    Exit Function
                End If

                ' sA is the member's prototype including its type. A same-named base member whose
                ' prototype differs, or cannot be read and so compares as an
                ' empty string, makes the member overloaded. A method or property also meets
                ' itself in colM, but its own prototype matches sA.
                sA = cX.Prototype(vsCMPrototype.vsCMPrototypeType)

                'get the base members
                If ceBase.Kind = vsCMElement.vsCMElementClass Then
                    Dim cbX As CodeClass = ceBase
                    colM = cbX.Members
                ElseIf ceBase.Kind = vsCMElement.vsCMElementInterface Then
                    Dim cbX As CodeInterface = ceBase
                    colM = cbX.Members
                Else    'bad object passed in
                    ' A base that is neither a class nor an interface gives False.
                    HasOverloads = False
                    Exit Function
                End If


                For Each cevB In colM
                    If ceX.Name = cevB.Name Then
                        Dim cfB As CodeFunction = Nothing
                        Try
                            If cevB.Kind = vsCMElement.vsCMElementProperty Then
                                Try
                                    cfB = DirectCast(cevB, CodeProperty).Getter
                                Catch
                                    'do nothing on purpose
                                End Try
                                If cfB Is Nothing Then cfB = DirectCast(cevB, CodeProperty).Setter
                            Else
                                cfB = DirectCast(cevB, CodeFunction)
                            End If
                            sB = cfB.Prototype(vsCMPrototype.vsCMPrototypeType)
                        Catch
                            sB = ""
                        End Try
                        If sB.Equals(sA) = False Then
                            HasOverloads = True
                            Exit Function
                        End If
                    End If
                Next 'cevB
            End Function

            Private Shared Function GetTheXMLComment(ByVal ceX As CodeElement, _
                                                     ByVal LangType As ELanguageType) As String
                GetTheXMLComment = ""

                'if user does not want XML comments then return blank string
                If Not CGenerateCode.mm_bUseXMLComments Then
                    GetTheXMLComment = ""
                    Exit Function
                End If

                'try to get the containing code element
                Dim ceCont As CodeElement = Nothing
                Try
                    ' The parent of the member's collection is the base type that declares it, and
                    ' its Name goes into the summary. If it cannot be read, an empty string is
                    ' returned.
                    ceCont = ceX.Collection.Parent
                Catch
                    'just continue while with the default value
                End Try
                If ceCont Is Nothing Then
                    'can't do this for some reason so just exit
                    Exit Function
                End If

                'create the string
                If ceX.Kind = vsCMElement.vsCMElementProperty Then
                    ' The last argument tells Utils.GetXmlComment whether the target is VB.
                    GetTheXMLComment = Utils.GetXmlComment( _
                            "Overrides the corresponding property from the " + ceCont.Name + " base type.", "", _
                            (LangType = ELanguageType.eltVBasic))
                Else
                    GetTheXMLComment = Utils.GetXmlComment( _
                            "Overrides the corresponding method from the " + ceCont.Name + " base type.", "", _
                            (LangType = ELanguageType.eltVBasic))
                End If
            End Function

            Private Shared Function GetAccessString(ByVal ceX As CodeElement, ByVal LangType As ELanguageType) As String
                'get access string on the object
                Dim sX As String = ""
                Dim va As vsCMAccess

                'private element don't have access so we don't have to worry about them
                Select Case ceX.Kind
                    Case vsCMElement.vsCMElementFunction
                        va = DirectCast(ceX, CodeFunction).Access
                    Case vsCMElement.vsCMElementProperty
                        va = DirectCast(ceX, CodeProperty).Access
                End Select

                Select Case LangType
                    Case ELanguageType.eltVBasic
                        Select Case va
                            Case vsCMAccess.vsCMAccessPublic : sX = "Public "
                            Case vsCMAccess.vsCMAccessProtected : sX = "Protected "
                            Case vsCMAccess.vsCMAccessProject : sX = "Friend "
                            Case vsCMAccess.vsCMAccessProjectOrProtected : sX = "Protected Friend "
                        End Select
                    Case ELanguageType.eltCSharp
                        Select Case va
                            Case vsCMAccess.vsCMAccessPublic : sX = "public "
                            Case vsCMAccess.vsCMAccessProtected : sX = "protected "
                            Case vsCMAccess.vsCMAccessProject : sX = "internal "
                            Case vsCMAccess.vsCMAccessProjectOrProtected : sX = "protected internal "
                        End Select
                End Select

                GetAccessString = sX
            End Function

            Private Shared Function GetModifierString(ByVal BaseKey As String, _
                                                      ByVal MemberKey As String, _
                                                      ByVal bCanBeOverriden As Boolean, _
                                                      ByVal bHasOverloads As Boolean, _
                                                      ByVal LangType As ELanguageType) As String
                'returns the modifier string (Overrides & Overloads (vb), override, shadow, new) for the member
                Dim sX As String = ""

                sX = "" 'blank out the ReturnValue to its default for this function

                Select Case LangType
                    Case ELanguageType.eltVBasic
                        ' Overridable members get Overrides, plus Overloads when HasOverloads
                        ' found a differing same-named member. The rest are hidden with Shadows in
                        ' VB and new in C#.
                        If bCanBeOverriden Then
                            sX = "Overrides "
                            If bHasOverloads Then sX += "Overloads "
                        Else 'don't check if the member has overloads, since its private it wont
                            sX = "Shadows "
                        End If
                    Case ELanguageType.eltCSharp
                        If bCanBeOverriden Then
                            sX = "override "
                        Else
                            sX = "new "
                        End If
                End Select

                GetModifierString = sX
            End Function

        End Class
#End Region

    End Class
End Class
