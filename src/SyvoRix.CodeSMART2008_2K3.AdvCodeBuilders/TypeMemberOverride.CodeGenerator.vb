' Builds the tree of base types and the list of overridable members for a selected code element,
' records which members the user ticks, and turns those picks into override source text.
' LoadBaseAndInterfaces walks the element's bases through the EnvDTE code model. When the element
' has no containing project, FindType resolves it by reflection and the walk carries on over
' System.Type objects. Each base becomes a CBase held in mm_colBases under its key, and its tree
' node is tagged with that same key. A pick is stored as base key, NewLine, member key.
' AddListItem checks pick keys in that form and GetMemberCode splits them apart to find the member
' whose code it builds.
Option Strict Off
Option Explicit On

Imports EnvDTE
Imports System.Windows.Forms
Imports System.Reflection
Imports VSLangProj


Imports SyvoRix.CodeSMART2008_2K3.Globals
Partial Friend Class TypeMemberOverride
	Inherits System.Windows.Forms.Form
	
    Partial Private Class CGenerateCode

        ''' <summary>
        ''' The key is stored as both key and value. Errors from the collection are swallowed, so
        ''' adding a pick that is already there (a duplicate key) leaves the list unchanged and does
        ''' not fail. Keys must be in the form base key, NewLine, member key, or GetMemberCode will
        ''' produce nothing for them.
        ''' </summary>
        Public Sub AddToOverrideList(ByVal NewKey As String)
            Try
                mm_colOverride.Add(NewKey, NewKey)
            Catch e As Exception
            End Try
        End Sub
        ''' <summary>
        ''' Any error from the removal is ignored, so callers need not check whether the pick
        ''' exists.
        ''' </summary>
        Public Sub DeleteFromOverrideList(ByVal ExistingKey As String)
            Try
                mm_colOverride.Remove(ExistingKey)
            Catch e As Exception
            End Try
        End Sub

        Public Function OverrideListCount() As Integer
            ' Guards the case where no override list has been created yet, so callers get 0
            ' instead of an exception.
            If mm_colOverride Is Nothing Then
                Return 0
            Else
                Return mm_colOverride.Count
            End If
        End Function

        ''' <summary>
        ''' Generates code for every pick in turn and joins the results. The local named vbcrlf is
        ''' the output buffer; it starts as a single NewLine. Duplicate or empty results are
        ''' dropped.
        ''' </summary>
        Public Function GetCode(ByVal EncloseInRegion As Boolean, ByVal UseXMLComments As Boolean) As String
            Dim oK
            Dim strOverride As String

            Dim vbcrlf As String = Environment.NewLine
			Dim strTemp As String = ""
			Dim strKey As String = ""

            ' The flag is kept on the instance rather than passed to GetMemberCode.
            mm_bUseXMLComments = UseXMLComments

            For Each oK In mm_colOverride.Values
                strKey = CStr(oK)
                strTemp = GetMemberCode(strKey)
                ' A piece is appended only if the buffer does not already contain it. For example,
                ' two picks that yield identical text add it once. An empty result comes back from
                ' GetMemberCode as a bare NewLine, which the buffer (starting with NewLine)
                ' already contains, so it is skipped.
                If (vbcrlf.IndexOf(strTemp) < 0) Then vbcrlf = vbcrlf & strTemp & Environment.NewLine
            Next oK

            ' Wrapping happens once, around all the generated members, using the current language
            ' type.
            If EncloseInRegion Then vbcrlf = Globals_Local.ApplyRegion(vbcrlf, "Implement member override", mm_LangType, "")

            GetCode = vbcrlf
        End Function

        ''' <summary>
        ''' Splits the pick key at its first NewLine. The part before is the base key into
        ''' mm_colBases; the part after, with any further NewLines removed, is the member key into
        ''' that base's Members. For example "A" NewLine "B" gives base "A" and member "B".
        ''' </summary>
        Private Function GetMemberCode(ByVal Key As String) As String
            Dim el As EnvDTE.CodeElement
            Dim OverrideBody As String
            Dim m As System.Reflection.MemberInfo

            Dim strBaseKey As String = ""
            Dim strMemberKey As String = ""
            Dim strFullBody As String = ""

            Dim oMember As CBaseMember
            Dim oBase As CBase

            strMemberKey = ""
            strBaseKey = ""
            Try
                ' A key without a NewLine makes IndexOf return -1, so Substring throws. The catch
                ' leaves both parts empty, and the next check then returns an empty string.
                strBaseKey = Key.Substring(0, Key.IndexOf(Environment.NewLine)).Trim()
                strMemberKey = Key.Substring(Key.IndexOf(Environment.NewLine))
                strMemberKey = strMemberKey.Replace(Environment.NewLine, "").Trim()
            Catch e As Exception
            End Try
            If strBaseKey.Length = 0 Or strMemberKey.Length = 0 Then Return ""
            ' An unknown base key leaves oBase as Nothing, so the member lookup throws. The catch
            ' then leaves el and m as Nothing and no body is produced.
            Try
                oBase = CType(mm_colBases(strBaseKey), CBase)
                oMember = CType(oBase.Members(strMemberKey), CBaseMember)
                el = oMember.AsCodeElement
                m = oMember.AsMemberInfo
            Catch e As Exception

            End Try

			' The code-model form is preferred whenever the member has a CodeElement; the
			' reflection helper is used only when just a MemberInfo is present.
			If Not (m Is Nothing) Or Not (el Is Nothing) Then
				If Not (el Is Nothing) Then
                    strFullBody = EnvDTEHelper.GetFullBody(oMember, strMemberKey, strBaseKey, mm_LangType)
                Else
                    strFullBody = ReflectionHelper.GetFullBody(oMember, strMemberKey, strBaseKey, mm_LangType)
                End If
			End If

			' NewLine is appended even when the body is empty. GetCode relies on this for its
			' duplicate check.
			GetMemberCode = strFullBody & Environment.NewLine


			oBase = Nothing
			oMember = Nothing
			el = Nothing
		End Function

        ''' <summary>
        ''' Fills the tree under nodCodeEl with the bases of CodeEl. Elements that belong to a
        ''' project are read through the code model. Otherwise the element is looked up as a
        ''' System.Type, and its node is replaced by one built from that type.
        ''' </summary>
        Private Sub LoadBaseAndInterfaces(ByVal CodeEl As EnvDTE.CodeElement, ByVal nodCodeEl As TreeNode)
            Dim loadOK As Boolean = False
            Dim bHasBase As Boolean = False
            Dim bHasInterface As Boolean = False

            ' Once FindType has resolved a type, mm_WorkWithReflection is True and the code-model
            ' route is skipped for every later element.
            If mm_WorkWithReflection = False Then
                Try
                    bHasBase = True
                    ' Elements from referenced libraries have no usable ProjectItem; reading it
                    ' may throw, and that is treated the same as having no project.
                    If (CodeEl.ProjectItem.ContainingProject Is Nothing) Then bHasBase = False
                Catch
                    bHasBase = False
                End Try

                If bHasBase = True Then
                    loadOK = LoadBase(CodeEl, nodCodeEl)
                    ' If no base node could be added, interfaces are not loaded either.
                    If loadOK = False Then Exit Sub
                    bHasInterface = LoadInterfaces(CodeEl, nodCodeEl)
                End If
            End If

			' This is the fallback for elements outside the project. It is skipped if reflection
			' mode was already on.
			If mm_WorkWithReflection = False And bHasBase = False Then
				Dim t As System.Type = FindType(CodeEl)
				If t Is Nothing Then Exit Sub

                Dim nodT As TreeNode
                Dim nodBase As TreeNode
                Dim strNodCodeElKey As String = ""
                Dim oBase As CBase

                If nodCodeEl Is Nothing Then
                    ' "0_" is the parent key used for nodes at the top level of the tree.
                    strNodCodeElKey = "0_"
                Else
                    strNodCodeElKey = nodCodeEl.Tag.ToString()
                End If

                If Not nodCodeEl Is Nothing Then
                    ' A top-level node is removed with its mm_colBases entry, then re-created at
                    ' the root from the reflected type.
                    If nodCodeEl.Parent Is Nothing Then
                        nodCodeEl.Remove()
                        mm_colBases.Remove(strNodCodeElKey)

                        oBase = New CBase
                        oBase.InitInfo(t, "0_", mm_bUseFullName)


                        Try
                            nodBase = AddNode(Nothing, oBase.Key, oBase.Text)
                        Catch
                        End Try

                    Else
                        ' The parent is captured before Remove, because a removed node no longer
                        ' reports its parent. The new node is then added back under that same
                        ' parent with the parent's key.
                        nodT = nodCodeEl.Parent
                        nodCodeEl.Remove()
                        mm_colBases.Remove(strNodCodeElKey)

                        oBase = New CBase
                        oBase.InitInfo(t, nodT.Tag.ToString, mm_bUseFullName)

                        Try
                            nodBase = AddNode(nodT, oBase.Key, oBase.Text)
                        Catch
                        End Try
                    End If
                End If


                ' The base is registered and its own bases are walked only if a node was actually
                ' created, so tree nodes and mm_colBases entries stay paired.
                If Not nodBase Is Nothing Then
                    mm_colBases.Add(oBase.Key, oBase)
                    LoadBaseAndInterfaces(t, nodBase)
                End If
            End If
        End Sub

        ''' <summary>
        ''' Adds one node per class or interface base of a class or interface element, recursing
        ''' into each one. It returns True if at least one such node was added. Other element kinds
        ''' leave exBases as Nothing, and the result is False.
        ''' </summary>
        Private Function LoadBase(ByVal CodeEl As EnvDTE.CodeElement, ByVal nodCodeEl As TreeNode) As Boolean
            Dim exBases As EnvDTE.CodeElements = Nothing
            Dim loadOK As Boolean = False
            Dim i As Integer
            Dim ce As EnvDTE.CodeElement
            Dim nod As TreeNode = Nothing
            Dim strKey As String = ""
            Dim oBase As CBase

            LoadBase = False

            Try
                If CodeEl.Kind = EnvDTE.vsCMElement.vsCMElementClass Then
                    exBases = (CType(CodeEl, CodeClass)).Bases
                ElseIf CodeEl.Kind = EnvDTE.vsCMElement.vsCMElementInterface Then
                    exBases = (CType(CodeEl, CodeInterface)).Bases
                End If
            Catch e As Exception
            End Try

            If Not (exBases Is Nothing) Then
                If (exBases.Count = 0) Then
                    ' A Visual Basic type with no explicit base still derives from System.Object,
                    ' so that base is added by reflection. The function still returns False on
                    ' this path.
                    If mm_LangType = ELanguageType.eltVBasic Then
                        ' Add the default base = system.Object for VB.
                        Dim t As System.Type = System.Type.GetType("System.Object")
                        If nodCodeEl Is Nothing Then
                            strKey = "0_"
                        Else
                            strKey = nodCodeEl.Tag.ToString()
                        End If
                        oBase = New CBase
                        oBase.InitInfo(t, strKey, mm_bUseFullName)
                        Try
                            nod = AddNode(nodCodeEl, oBase.Key, oBase.Text)
                        Catch
                        End Try
                        If Not nod Is Nothing Then
                            mm_colBases.Add(oBase.Key, oBase)
                        End If
                    End If
                    Exit Function
                End If

                ' EnvDTE collections are indexed from 1. An item that cannot be read is skipped.
                For i = 1 To exBases.Count
                    Try
                        ce = exBases.Item(i)
                    Catch ex As Exception
                        ce = Nothing
                    End Try

                    If Not (ce Is Nothing) Then
                        Select Case ce.Kind
                            Case EnvDTE.vsCMElement.vsCMElementInterface, EnvDTE.vsCMElement.vsCMElementClass
                                If nodCodeEl Is Nothing Then
                                    strKey = "0_"
                                Else
                                    strKey = nodCodeEl.Tag.ToString()
                                End If
                                oBase = New CBase
                                oBase.InitInfo(ce, strKey, mm_bUseFullName)
                                Try
                                    nod = AddNode(nodCodeEl, oBase.Key, oBase.Text)
                                Catch ex As Exception
                                    nod = Nothing
                                End Try
                                If Not nod Is Nothing Then
                                    loadOK = True
                                    mm_colBases.Add(oBase.Key, oBase)
                                    ' Recursion is depth-first, so each base's own ancestors are
                                    ' loaded before the next sibling base.
                                    LoadBaseAndInterfaces(ce, nod)
                                End If
                        End Select
                    End If
                Next i
                LoadBase = loadOK
            End If
        End Function
		Private Function LoadInterfaces(ByVal CodeEl As EnvDTE.CodeElement, ByVal nodCodeEl As TreeNode) As Boolean
			Dim loadOK As Boolean = False
			Dim i As Integer
			Dim el As EnvDTE.CodeElement
			Dim nod As TreeNode
			Dim strKey As String = ""
			Dim oBase As CBase

			LoadInterfaces = False

		End Function
		
		''' <summary>
		''' The tag holds the key that links the node back to its mm_colBases entry. The font is
		''' derived from the tree's font in regular style. A node with no parent goes to the root.
		''' </summary>
		Private Function AddNode(ByVal ParentNode As TreeNode, ByVal sKey As String, ByVal sText As String) As TreeNode
			Dim nod As TreeNode
			
			nod = New TreeNode
			With nod
				.Tag = sKey
				.Text = sText
				.ImageIndex = 0
				.Expand()
				.NodeFont = New System.Drawing.Font(Me.mm_TVW.Font, FontStyle.Regular)
			End With
			
			If ParentNode Is Nothing Then
				mm_TVW.Nodes.Add(nod)
			Else
				ParentNode.Nodes.Add(nod)
			End If
			AddNode = nod
			
		End Function
		
		''' <summary>
		''' Builds the list row for one member. The tag is the member's control letter, "_", then
		''' its key; SortList groups rows by the first character of that tag. Rows for members that
		''' cannot be overridden are built and returned but never added to mm_LST.
		''' </summary>
		Private Function AddListItem(ByVal oMember As CBaseMember) As ListViewItem
			Dim li As ListViewItem
			
			li = New ListViewItem
			With li

				Dim s As vsCMElement

				.Tag = oMember.Tag & "_" & oMember.Key
				.Text = oMember.Text

				If (oMember.CanBeOverriden = False) Then
					.ForeColor = System.Drawing.Color.DarkGray
				End If

				' Icons are chosen from the reflection member type when a MemberInfo exists,
				' otherwise from the code element kind: 1 for methods, 2 for properties, 3 for
				' events. Other kinds keep the default image.
				If Not (oMember.AsMemberInfo Is Nothing) Then
					Select Case oMember.AsMemberInfo.MemberType
						Case MemberTypes.Event
							.ImageIndex = 3
						Case MemberTypes.Method
							.ImageIndex = 1
						Case MemberTypes.Property
							.ImageIndex = 2
					End Select
				Else
					s = oMember.AsCodeElement.Kind
					If s = EnvDTE.vsCMElement.vsCMElementFunction Then
						.ImageIndex = 1
					ElseIf s = EnvDTE.vsCMElement.vsCMElementProperty Then
						.ImageIndex = 2
					ElseIf s = EnvDTE.vsCMElement.vsCMElementEventsDeclaration Then
						.ImageIndex = 3
					End If
				End If

				' The check state is restored from the override list, using the same key form that
				' GetMemberCode splits: the base key, NewLine, then the member key.
				.Checked = mm_colOverride.ContainsKey(oMember.ParentKey & Environment.NewLine & oMember.Key)

			End With 'With li
			
			
			If oMember.CanBeOverriden = True Then
				mm_LST.Items.Add(li)
			End If
			
			AddListItem = li
		End Function
		
		''' <summary>
		''' Sorts rows by control letter first and text second. The first character of each tag is
		''' briefly prefixed to the text and removed after sorting; for example, tag "M_x" with text
		''' "Foo" sorts as "MFoo" and then shows as "Foo" again. Sorting is turned off during both
		''' edits so the list does not re-sort while texts change. Every row needs a non-empty tag.
		''' </summary>
		Private Sub SortList()
			Dim i As Integer
			
			mm_LST.Sorting = SortOrder.None
			For i = 0 To mm_LST.Items.Count - 1
				mm_LST.Items.Item(i).Text = CStr(mm_LST.Items(i).Tag).Substring(0, 1) & mm_LST.Items(i).Text
			Next 
			mm_LST.Sorting = SortOrder.Ascending
			mm_LST.Sort()
			mm_LST.Sorting = SortOrder.None
			For i = 0 To mm_LST.Items.Count - 1
                mm_LST.Items.Item(i).Text = mm_LST.Items(i).Text.Substring(1)
            Next 

        End Sub

        ''' <summary>
        ''' Resolves a code element to a System.Type by its full name. It tries the core library
        ''' first, then each reference of the project that owns mm_Class, and the first match wins.
        ''' Success turns on reflection mode; failure returns Nothing.
        ''' </summary>
        Private Function FindType(ByVal ceX As EnvDTE.CodeElement) As System.Type
            Dim oAsm As System.Reflection.Assembly
            Dim oAsm1 As System.Reflection.Assembly
            Dim t As System.Type = Nothing

            Dim ref As Reference
            Dim ex As Exception
            Dim prj As VSLangProj.VSProject

            ' Def, we trie with the system libraries
            Try
                Dim x As New Boolean
                ' Boolean is defined in the core library, so its assembly is the one that holds
                ' the system types.
                oAsm = x.GetType.Assembly
                t = oAsm.GetType(ceX.FullName)
            Catch ex
                t = Nothing
            End Try

            If Not (t Is Nothing) Then
                mm_WorkWithReflection = True
                FindType = t
                Exit Function
            End If

            Try
                ' If the project object is not a VSLangProj project the cast fails, and the search
                ' ends with Nothing.
                prj = CType(mm_Class.ProjectItem.ContainingProject.Object, VSLangProj.VSProject)
            Catch
                GoTo allDone
            End Try

            For Each ref In prj.References
                Try
                    ' A reference whose assembly cannot be loaded, or whose path is unusable, is
                    ' skipped rather than ending the search.
                    oAsm1 = Assembly.LoadFrom(ref.Path)
                    t = oAsm1.GetType(ceX.FullName)
                Catch
                    t = Nothing
                End Try
                If Not (t Is Nothing) Then Exit For
            Next ref

            If Not (t Is Nothing) Then
                mm_WorkWithReflection = True
                FindType = t
                Exit Function
            End If


allDone:

        End Function

        ''' <summary>
        ''' Adds the reflected base class of oType and recurses into it. The chain stops where
        ''' BaseType is Nothing, as for System.Object and for interfaces.
        ''' </summary>
        Private Sub LoadBase(ByVal oType As System.Type, ByVal nodType As TreeNode)
            Dim typeBase As System.Type
            Dim oBase As CBase
            Dim nod As TreeNode

            typeBase = oType.BaseType()
            If typeBase Is Nothing Then Exit Sub

            oBase = New CBase
            oBase.InitInfo(typeBase, nodType.Tag.ToString, mm_bUseFullName)

            Try
                nod = AddNode(nodType, oBase.Key, oBase.Text)
            Catch ex As Exception
                nod = Nothing
            End Try
            If Not nod Is Nothing Then
                mm_colBases.Add(oBase.Key, oBase)
                LoadBaseAndInterfaces(typeBase, nod)
            End If
        End Sub

        Private Sub LoadInterfaces(ByVal oType As System.Type, ByVal nodCodeEl As TreeNode)
            Dim typeBase As System.Type
            Dim oBase As CBase
            Dim i As Integer
            Dim nod As TreeNode

            Return
        End Sub
        ''' <summary>
        ''' Reflection counterpart of the code-model walk. A Nothing type adds nothing.
        ''' </summary>
        Private Sub LoadBaseAndInterfaces(ByVal oType As System.Type, ByVal nodType As TreeNode)

            If Not (oType Is Nothing) Then
                LoadBase(oType, nodType)

                LoadInterfaces(oType, nodType)
            End If

        End Sub

        ''' <summary>
        ''' Controls whether base names are shown with full names when each CBase builds its text.
        ''' </summary>
        Public Property UseFullName() As Boolean
			Get
				UseFullName = mm_bUseFullName
			End Get
			Set(ByVal Value As Boolean)
				mm_bUseFullName = Value
			End Set
		End Property


#Region " CBase class "

        ''' <summary>
        ''' One base type in the tree. Exactly one of Base_AsCodeEl or Base_AsType is set, depending
        ''' on which InitInfo overload ran. Its key is derived from the parent key, and Members maps
        ''' member keys to CBaseMember objects; GetMemberCode resolves picks through it.
        ''' </summary>
        Private Class CBase
            Private m_strText As String = ""
            Private m_strTag As String = ""
            Private m_colMembers As Hashtable
            Private m_strKey As String = ""

            Private m_ceBase As CodeElement
            Private m_tpBase As System.Type

            Private m_bUseFullName As Boolean

            Public Sub New()
            End Sub


            Public Property UseFullName() As Boolean
                Get
                    UseFullName = m_bUseFullName
                End Get
                Set(ByVal Value As Boolean)
                    m_bUseFullName = Value
                End Set
            End Property


            Public ReadOnly Property Base_AsCodeEl() As CodeElement
                Get
                    Base_AsCodeEl = m_ceBase
                End Get
            End Property
            Public ReadOnly Property Base_AsType() As System.Type
                Get
                    Base_AsType = m_tpBase
                End Get
            End Property

            Public Property Key() As String
                Get
                    Key = m_strKey
                End Get
                Set(ByVal Value As String)
                    m_strKey = Value
                End Set
            End Property

            Public Property Members() As Hashtable
                Get
                    Members = m_colMembers
                End Get
                Set(ByVal Value As Hashtable)
                    m_colMembers = Value
                End Set
            End Property

            Public Property Tag() As String
                Get
                    Tag = m_strTag
                End Get
                Set(ByVal Value As String)
                    m_strTag = Value
                End Set
            End Property

            Public Property Text() As String
                Get
                    Text = m_strText
                End Get
                Set(ByVal Value As String)
                    m_strText = Value
                End Set
            End Property

            Public Sub InitInfo(ByVal oBase As CodeElement, ByVal ParentKey As String, ByVal UseFullName As Boolean)
                m_ceBase = oBase
                m_strKey = EnvDTEHelper.GetKey(m_ceBase, ParentKey)
                m_strTag = EnvDTEHelper.GetControlLetter(m_ceBase)
                m_strText = EnvDTEHelper.GetText(m_ceBase, UseFullName)
                ' Members are keyed under this base's own key, and the interface flag tells the
                ' helper that the members come from an interface.
                m_colMembers = EnvDTEHelper.GetBaseMembers(m_ceBase, m_strKey, m_ceBase.Kind = vsCMElement.vsCMElementInterface)
            End Sub

            Public Sub InitInfo(ByVal oBase As System.Type, ByVal ParentKey As String, ByVal UseFullName As Boolean)

                m_tpBase = oBase
                m_strKey = ReflectionHelper.GetKey(m_tpBase, ParentKey)
                m_strTag = ReflectionHelper.GetControlLetter(m_tpBase)
                m_strText = ReflectionHelper.GetText(m_tpBase, UseFullName)
                ' This mirrors the code-model overload, with IsInterface supplying the interface
                ' flag.
                m_colMembers = ReflectionHelper.GetBaseMembers(m_tpBase, m_strKey, m_tpBase.IsInterface)

            End Sub

        End Class

#End Region

#Region " CBaseMember Class "

        ''' <summary>
        ''' One member of a base. ParentKey is the owning base's key, and together with Key it forms
        ''' the pick key stored in the override list.
        ''' </summary>
        Private Class CBaseMember
            Private m_bHasOverloads As Boolean
            Private m_bCanBeOverriden As Boolean
            Private m_strParentKey As String = ""
            Private m_strText As String = ""
            Private m_strTag As String = ""
            Private m_strKey As String = ""
            Private m_ceMember As CodeElement
            Private m_miMember As MemberInfo

            Public Sub New()
            End Sub

            Public Sub InitInfo(ByVal oMember As CodeElement, ByVal ceBase As CodeElement, ByVal ParentKey As String)
                m_ceMember = oMember

                m_strKey = EnvDTEHelper.GetKey(m_ceMember, ParentKey)
                m_strParentKey = ParentKey
                m_bCanBeOverriden = EnvDTEHelper.CanBeOverriden(m_ceMember)
                ' The owning base is passed so overloads can be detected among its members.
                m_bHasOverloads = EnvDTEHelper.HasOverloads(oMember, ceBase)
                m_strTag = EnvDTEHelper.GetControlLetter(m_ceMember)
                ' Member text is always built without full names, whatever the base's setting.
                m_strText = EnvDTEHelper.GetText(m_ceMember, False)
            End Sub
            Public Sub InitInfo(ByVal oMember As MemberInfo, ByVal tpBase As System.Type, ByVal ParentKey As String)
                m_miMember = oMember

                m_strKey = ReflectionHelper.GetKey(m_miMember, ParentKey)
                m_strParentKey = ParentKey
                m_bCanBeOverriden = ReflectionHelper.CanBeOverriden(m_miMember)
                m_bHasOverloads = ReflectionHelper.HasOverloads(oMember, tpBase)
                m_strTag = ReflectionHelper.GetControlLetter(m_miMember)
                m_strText = ReflectionHelper.GetText(m_miMember)
            End Sub


            ''' <summary>
            ''' GetMemberCode and AddListItem choose between the code-model and reflection paths by
            ''' which of these two properties is set.
            ''' </summary>
            Public Property AsCodeElement() As CodeElement
                Set(ByVal Value As EnvDTE.CodeElement)
                    m_ceMember = Value
                End Set
                Get
                    AsCodeElement = m_ceMember
                End Get
            End Property

            Public Property AsMemberInfo() As System.Reflection.MemberInfo
                Set(ByVal Value As System.Reflection.MemberInfo)
                    m_miMember = Value
                End Set
                Get
                    AsMemberInfo = m_miMember
                End Get
            End Property

            Public Property Key() As String
                Get
                    Key = m_strKey
                End Get
                Set(ByVal Value As String)
                    m_strKey = Value
                End Set
            End Property

            Public Property Tag() As String
                Get
                    Tag = m_strTag
                End Get
                Set(ByVal Value As String)
                    m_strTag = Value
                End Set
            End Property
            Public Property Text() As String
                Get
                    Text = m_strText
                End Get
                Set(ByVal Value As String)
                    m_strText = Value
                End Set
            End Property


            Public Property ParentKey() As String
                Get
                    ParentKey = m_strParentKey
                End Get
                Set(ByVal Value As String)
                    m_strParentKey = Value
                End Set
            End Property
            Public Property CanBeOverriden() As Boolean
                Get
                    CanBeOverriden = m_bCanBeOverriden
                End Get
                Set(ByVal Value As Boolean)
                    m_bCanBeOverriden = Value
                End Set
            End Property

            Public Property HasOverloads() As Boolean
                Get
                    HasOverloads = m_bHasOverloads
                End Get
                Set(ByVal Value As Boolean)
                    m_bHasOverloads = Value
                End Set
            End Property

        End Class

#End Region

    End Class
End Class
