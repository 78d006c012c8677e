' Builds a tree of the base types of a class, lets the user pick inherited members to override,
' and emits source text for the picked members. LoadBaseAndInterfaces walks the code-model bases
' of an element through LoadBase. Each base becomes a CBase stored in mm_colBases, and a tree node
' whose Tag holds the same key. When a base lies outside any project, FindType resolves it to a
' System.Type, switches the shared mm_WorkWithReflection flag on, and the Type overloads walk the
' BaseType chain instead. Picked members are kept in mm_colOverride as "baseKey NewLine memberKey"
' strings, which GetCode turns into code through GetMemberCode.
Imports SyvoRix.CodeSMART2008_2K5.Globals
Imports EnvDTE
Imports System.Reflection
Imports VSLangProj

Partial Friend Class TypeMemberOverride

    Inherits System.Windows.Forms.Form

    Partial Private Class CGenerateCode


#Region " local variables declaration | Constants"
        'local variables

        ' current CodeSMART options

#End Region

#Region " public methods & functions "
        ''' <summary>
        ''' Refreshes a node's caption and, recursively, all its descendants' captions from the
        ''' CBase registered under the node's Tag, using the current mm_bUseFullName. A Nothing node
        ''' returns at once. If no CBase is found under the key, the lookup exception is swallowed
        ''' and that node and its whole subtree keep their old text.
        ''' </summary>
        Public Sub ChangeNodesTextAppearance(ByVal nodX As System.Windows.Forms.TreeNode)
            Dim oB As CBase = Nothing
            Dim strKey As String = ""
            Dim colNodes As System.Windows.Forms.TreeNodeCollection = Nothing
            If nodX Is Nothing Then
                Exit Sub
            End If
            ' AddNode always stores the CBase key in Tag, so the Tag must be set for this to work.
            strKey = nodX.Tag.ToString
            Try
                oB = CType(mm_colBases.Item(strKey), CBase)
            Catch
            End Try
            If Not oB Is Nothing Then
                'update the node
                If Not oB.Base_AsCodeEl Is Nothing Then
                    ' A code-model base takes priority; the reflection Type is used only when no
                    ' code element was stored.
                    nodX.Text = EnvDTEHelper.GetText(oB.Base_AsCodeEl, mm_bUseFullName)
                Else
                    nodX.Text = ReflectionHelper.GetText(oB.Base_AsType, mm_bUseFullName)
                End If
                'get the child nodes
                Try
                    colNodes = nodX.Nodes
                Catch
                End Try
                If Not colNodes Is Nothing Then
                    ' Depth-first recursion; each child is resolved through its own Tag key.
                    For Each child As System.Windows.Forms.TreeNode In colNodes
                        ChangeNodesTextAppearance(child)
                    Next
                End If
            End If
        End Sub


        ''' <summary>
        ''' The key is stored as both key and value so GetCode can read the keys back by iterating
        ''' Values. Any exception from Add is swallowed.
        ''' </summary>
        Public Sub AddToOverrideList(ByVal NewKey As String)
            Try
                mm_colOverride.Add(NewKey, NewKey)
            Catch
            End Try
        End Sub


        ''' <summary>
        ''' Any exception from Remove is swallowed, so removing a key that is not present does
        ''' nothing visible.
        ''' </summary>
        Public Sub DeleteFromOverrideList(ByVal ExistingKey As String)
            Try
                mm_colOverride.Remove(ExistingKey)
            Catch
            End Try
        End Sub

        ''' <summary>
        ''' Returns 0 rather than failing when the override collection has not been created.
        ''' </summary>
        Public Function OverrideListCount() As Integer
            If mm_colOverride Is Nothing Then
                Return 0
            Else
                Return mm_colOverride.Count
            End If
        End Function


        ''' <summary>
        ''' Concatenates the code of every key in the override list and optionally wraps it in a
        ''' region for mm_LangType. The buffer starts with a NewLine on purpose. A key that yields
        ''' "" or just a NewLine is found at index 0 by IndexOf and is never appended. A member
        ''' whose generated text already occurs in the buffer is skipped too, so identical bodies
        ''' appear once.
        ''' </summary>
        Public Function GetCode(ByVal EncloseInRegion As Boolean, ByVal UseXMLComments As Boolean) As String
            Dim strCode As String = System.Environment.NewLine
            Dim obj As Object
            Dim strKey As String = ""
            Dim strTemp As String = ""

            ' Stored in the shared field before any member code is generated.
            mm_bUseXMLComments = UseXMLComments

            For Each obj In mm_colOverride.Values
                strKey = CStr(obj)
                strTemp = GetMemberCode(strKey)
                ' Substring test, not key test. Two different keys that produce identical text add
                ' only one copy.
                If strCode.IndexOf(strTemp) < 0 Then
                    strCode = strCode & strTemp & System.Environment.NewLine
                End If
            Next
            If EncloseInRegion Then
                ' Wraps the whole block in a region titled "Implement member override", formatted
                ' for the current language.
                strCode = Globals_Local.ApplyRegion(strCode, "Implement member override", mm_LangType, "")
            End If
            'Return the code
            Return strCode
        End Function

#End Region
#Region " Private methods & functions "

        ''' <summary>
        ''' Splits an override key of the form "base NewLine member" and renders that member's full
        ''' body. For example, "K1" &amp; NewLine &amp; "M1" gives base key "K1" and member key
        ''' "M1". "K1" is looked up in mm_colBases and "M1" in that base's Members. The result
        ''' always ends with an added NewLine, except when the key cannot be split, in which case ""
        ''' is returned.
        ''' </summary>
        Private Function GetMemberCode(ByVal Key As String) As String
            Dim strCode As String = ""
            Dim strBaseKey As String = ""
            Dim strMemberKey As String = ""
            Dim memberEl As CodeElement = Nothing
            Dim miX As MemberInfo = Nothing
            Dim oB As CBase
            Dim oM As CBaseMember = Nothing
            Dim strSep As String = System.Environment.NewLine

            strMemberKey = ""
            strBaseKey = ""
            Try
                ' With no NewLine in Key, IndexOf returns -1 and Substring throws. The catch
                ' leaves both keys empty, and the check below returns "".
                strBaseKey = Key.Substring(0, Key.IndexOf(strSep)).Trim
                strMemberKey = Key.Substring(Key.IndexOf(strSep))
                ' The member part still begins with the separator, so every NewLine is stripped
                ' and the rest trimmed.
                strMemberKey = strMemberKey.Replace(strSep, "").Trim
            Catch
            End Try
            If strBaseKey.Length = 0 Or strMemberKey.Length = 0 Then
                Return ""
            End If
            Try
                ' Any failed lookup leaves oM, memberEl and miX as Nothing, and the member then
                ' renders as empty text.
                oB = CType(mm_colBases.Item(strBaseKey), CBase)
                oM = CType(oB.Members(strMemberKey), CBaseMember)
                memberEl = oM.AsCodeElement
                miX = oM.AsMemberInfo
            Catch
            End Try
            ' Neither form was found, so strCode stays "" and only a NewLine is returned. GetCode
            ' drops that result.
            If miX Is Nothing AndAlso memberEl Is Nothing Then
            ElseIf Not memberEl Is Nothing Then
                ' When both forms are present, the code-model element wins over the MemberInfo.
                strCode = EnvDTEHelper.GetFullBody(oM, strMemberKey, strBaseKey, mm_LangType)
            Else
                strCode = ReflectionHelper.GetFullBody(oM, strMemberKey, strBaseKey, mm_LangType)
            End If
            GetMemberCode = strCode & System.Environment.NewLine
            oB = Nothing
            oM = Nothing
            memberEl = Nothing
        End Function


#End Region


        ''' <summary>
        ''' Expands the tree under nodCodeEl with the bases of a code-model element. Inside a
        ''' project, LoadBase adds the code-model bases; interfaces are tried only if at least one
        ''' base node was added. Outside a project, the node is rebuilt from the matching reflection
        ''' Type, and loading continues through the Type overloads. Nothing happens once
        ''' mm_WorkWithReflection is on.
        ''' </summary>
        Private Sub LoadBaseAndInterfaces(ByVal CodeEl As EnvDTE.CodeElement, ByVal nodCodeEl As System.Windows.Forms.TreeNode)
            Dim bHasBase As Boolean = False
            Dim bHasInterfaces As Boolean = False
            Dim inProject As Boolean

            If Not mm_WorkWithReflection Then
                Try
                    inProject = True
                    ' Reading ProjectItem throws for elements that live outside any project. The
                    ' catch marks them as not in a project.
                    inProject = Not CodeEl.ProjectItem.ContainingProject Is Nothing
                Catch
                    inProject = False
                End Try

                If inProject Then
                    bHasBase = LoadBase(CodeEl, nodCodeEl)
                    If Not bHasBase Then
                        Exit Sub
                    End If
                    bHasInterfaces = LoadInterfaces(CodeEl, nodCodeEl)
                End If
            End If

            ' Reached only for elements outside a project while still in code-model mode. A
            ' successful FindType turns mm_WorkWithReflection on, so later calls skip the
            ' code-model branch.
            If Not mm_WorkWithReflection And Not inProject Then

                Dim tpFound As System.Type

                tpFound = Me.FindType(CodeEl)

                If tpFound Is Nothing Then Exit Sub

                Dim strKey As String = ""
                Dim nodParent As TreeNode
                ' When nodCodeEl is Nothing, no node is created below (the first branch is empty),
                ' so the method ends without adding anything.
                If nodCodeEl Is Nothing Then
                    strKey = "0_"
                Else
                    strKey = nodCodeEl.Tag.ToString
                End If

                Dim oBase As CBase = Nothing
                Dim nodCurrent As System.Windows.Forms.TreeNode = Nothing

                If nodCodeEl Is Nothing Then

                ElseIf nodCodeEl.Parent Is Nothing Then
                    'base
                    nodCodeEl.Remove()
                    ' A root node and its CBase entry are dropped and recreated from the Type,
                    ' with "0_" as parent key, at the tree root.
                    mm_colBases.Remove(strKey)
                    oBase = New CBase
                    oBase.InitInfo(tpFound, "0_", mm_bUseFullName)
                    Try
                        nodCurrent = Me.AddNode(Nothing, oBase.Key, oBase.Text)
                    Catch
                    End Try
                Else
                    ' A child node is recreated under the same parent, using the parent's Tag as
                    ' parent key. The new node is appended after the parent's existing children.
                    nodParent = nodCodeEl.Parent
                    nodCodeEl.Remove()
                    mm_colBases.Remove(strKey)
                    oBase = New CBase
                    oBase.InitInfo(tpFound, nodParent.Tag.ToString, mm_bUseFullName)
                    Try
                        nodCurrent = AddNode(nodParent, oBase.Key, oBase.Text)
                    Catch
                    End Try
                End If

                ' The CBase is registered only when its node was created, which keeps the tree and
                ' mm_colBases in step. Recursion then follows the Type's BaseType chain.
                If Not nodCurrent Is Nothing Then
                    mm_colBases.Add(oBase.Key, oBase)
                    LoadBaseAndInterfaces(tpFound, nodCurrent)
                End If

            End If
        End Sub

        ''' <summary>
        ''' Adds a node and a CBase for each class or interface among the element's code-model
        ''' Bases, recursing into each one. Returns True only when at least one such node was added.
        ''' Elements that are neither class nor interface, or whose Bases cannot be read, return
        ''' False.
        ''' </summary>
        Private Function LoadBase(ByVal CodeEl As EnvDTE.CodeElement, ByVal nodCodeEl As System.Windows.Forms.TreeNode) As Boolean
            Dim colCol As EnvDTE.CodeElements = Nothing
            Dim ceX As EnvDTE.CodeElement
            Dim i As Integer
            Dim nodCurrent As System.Windows.Forms.TreeNode = Nothing
            Dim bReturn As Boolean = False
            Dim oBase As CBase
            Dim strKey As String = ""

            Try
                If CodeEl.Kind = vsCMElement.vsCMElementClass Then
                    'get all bases
                    colCol = CType(CodeEl, EnvDTE.CodeClass).Bases
                ElseIf CodeEl.Kind = vsCMElement.vsCMElementInterface Then
                    'get all bases
                    colCol = CType(CodeEl, EnvDTE.CodeInterface).Bases
                End If
            Catch
            End Try
            If colCol Is Nothing Then
                Exit Function
            ElseIf colCol.Count = 0 Then
                If mm_LangType = ELanguageType.eltVBasic Then
                    Dim tpObject As System.Type = System.Type.GetType("System.Object")
                    'the underlying object is an object
                    If nodCodeEl Is Nothing Then
                        strKey = "0_"
                    Else
                        strKey = nodCodeEl.Tag.ToString
                    End If
                    oBase = New CBase
                    oBase.InitInfo(tpObject, strKey, mm_bUseFullName)
                    Try
                        nodCurrent = Me.AddNode(nodCodeEl, oBase.Key, oBase.Text)
                    Catch
                    End Try
                    If Not nodCurrent Is Nothing Then
                        mm_colBases.Add(oBase.Key, oBase)
                    End If
                End If
                Return False
            Else
                ' CodeElements.Item is 1-based. An item that throws is treated as Nothing and
                ' skipped.
                For i = 1 To colCol.Count
                    Try
                        ceX = colCol.Item(i)
                    Catch
                        ceX = Nothing
                    End Try
                    If Not ceX Is Nothing Then
                        Select Case ceX.Kind
                            ' Only class and interface bases get nodes; other element kinds are
                            ' ignored.
                            Case vsCMElement.vsCMElementClass, vsCMElement.vsCMElementInterface
                                If nodCodeEl Is Nothing Then
                                    strKey = "0_"
                                Else
                                    strKey = nodCodeEl.Tag.ToString
                                End If
                                oBase = New CBase
                                oBase.InitInfo(ceX, strKey, mm_bUseFullName)
                                Try
                                    nodCurrent = AddNode(nodCodeEl, oBase.Key, oBase.Text)
                                Catch
                                    nodCurrent = Nothing
                                End Try
                                If Not nodCurrent Is Nothing Then
                                    bReturn = True
                                    mm_colBases.Add(oBase.Key, oBase)
                                    ' Depth-first: each base's own bases are loaded under its node
                                    ' before the next sibling base.
                                    LoadBaseAndInterfaces(ceX, nodCurrent)
                                End If
                        End Select
                    End If
                Next
                Return bReturn
            End If
        End Function


        ''' <summary>
        ''' Returns False and adds no nodes.
        ''' </summary>
        Private Function LoadInterfaces(ByVal CodeEl As EnvDTE.CodeElement, ByVal nodCodeEl As System.Windows.Forms.TreeNode) As Boolean
            Return False
        End Function

        ''' <summary>
        ''' Creates an expanded node with image 0, a regular-style copy of the tree view's font, and
        ''' the key in Tag. The node goes to the tree root when ParentNode is Nothing. The new node
        ''' is returned so callers can nest further bases under it.
        ''' </summary>
        Private Function AddNode(ByVal ParentNode As System.Windows.Forms.TreeNode, ByVal sKey As String, ByVal sText As String) As System.Windows.Forms.TreeNode
            Dim nodNew As New System.Windows.Forms.TreeNode
            With nodNew
                .Tag = sKey
                .Text = sText
                .ImageIndex = 0
                .Expand()
                .NodeFont = New System.Drawing.Font(mm_TVW.Font, System.Drawing.FontStyle.Regular)
            End With
            If ParentNode Is Nothing Then
                mm_TVW.Nodes.Add(nodNew)
            Else
                ParentNode.Nodes.Add(nodNew)
            End If
            Return nodNew
        End Function

        ''' <summary>
        ''' Builds a list item for a member and adds it to mm_LST only when the member can be
        ''' overridden, though the item is returned either way. Tag combines the member's control
        ''' letter and key, which SortList relies on. The image is 1 for methods, 2 for properties
        ''' and 3 for events; other kinds keep the default. The MemberInfo is checked first, so
        ''' AsCodeElement must be set whenever AsMemberInfo is Nothing.
        ''' </summary>
        Private Function AddListItem(ByVal oMember As CBaseMember) As System.Windows.Forms.ListViewItem
            Dim itmX As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem
            With itmX
                .Tag = oMember.Tag & "_" & oMember.Key
                .Text = oMember.Text
                If Not oMember.CanBeOverriden Then
                    .ForeColor = System.Drawing.Color.DarkGray
                End If
                If Not oMember.AsMemberInfo Is Nothing Then
                    Select Case oMember.AsMemberInfo.MemberType
                        Case MemberTypes.Method
                            .ImageIndex = 1
                        Case MemberTypes.Property
                            .ImageIndex = 2
                        Case MemberTypes.Event
                            .ImageIndex = 3
                    End Select
                Else
                    Select Case oMember.AsCodeElement.Kind
                        Case vsCMElement.vsCMElementFunction
                            .ImageIndex = 1
                        Case vsCMElement.vsCMElementProperty
                            .ImageIndex = 2
                        Case vsCMElement.vsCMElementEventsDeclaration
                            .ImageIndex = 3
                    End Select
                End If
                ' Checked state is rebuilt from the override list, using the same "ParentKey
                ' NewLine Key" format that GetMemberCode parses.
                .Checked = mm_colOverride.ContainsKey(oMember.ParentKey & System.Environment.NewLine & oMember.Key)
            End With
            If oMember.CanBeOverriden Then
                mm_LST.Items.Add(itmX)
            End If
            Return itmX
        End Function

        ''' <summary>
        ''' Groups items by the first character of their Tag, then by text. For example, an item
        ''' with Tag "M_x" and text "Foo" is sorted as "MFoo" and then restored to "Foo". Sorting is
        ''' reset to None afterwards so later additions stay where they are placed.
        ''' </summary>
        Private Sub SortList()
            'Sort the list
            Dim i As Integer
            mm_LST.Sorting = System.Windows.Forms.SortOrder.None
            For i = 0 To mm_LST.Items.Count - 1
                mm_LST.Items(i).Text = CStr(mm_LST.Items(i).Tag).Substring(0, 1) & mm_LST.Items(i).Text
            Next
            mm_LST.Sorting = System.Windows.Forms.SortOrder.Ascending
            mm_LST.Sort()
            mm_LST.Sorting = System.Windows.Forms.SortOrder.None
            For i = 0 To mm_LST.Items.Count - 1
                mm_LST.Items(i).Text = mm_LST.Items(i).Text.Substring(1)
            Next
        End Sub

        ''' <summary>
        ''' Resolves a code-model element to a System.Type by its FullName. The assembly that
        ''' defines Boolean is searched first. Then each reference of the project holding mm_Class
        ''' is loaded from its path, and the search stops at the first match. Any match turns
        ''' mm_WorkWithReflection on. Nothing is returned when no match is found, or when that
        ''' project cannot be read as a VSProject.
        ''' </summary>
        Private Function FindType(ByVal ceX As CodeElement) As Type
            Dim tpReturn As System.Type = Nothing
            Dim tpFound As Type
            Dim assComponent As System.Reflection.Assembly
            Dim assMine As System.Reflection.Assembly
            Dim p As VSLangProj.VSProject
            Dim ref As VSLangProj.Reference
            Dim bX As Boolean

            'search if official assembly
            Try
                ' bX is only used to reach the core library assembly through its Boolean type.
                assComponent = bX.GetType.Assembly
                tpFound = assComponent.GetType(ceX.FullName)
            Catch
                tpFound = Nothing
            End Try

            'return if found
            If Not tpFound Is Nothing Then
                mm_WorkWithReflection = True
                Return tpFound
            End If

            'search in references
            Try
                p = CType(mm_Class.ProjectItem.ContainingProject.Object, VSProject)
            Catch
                Return tpReturn
            End Try

            For Each ref In p.References
                Try
                    ' A reference that fails to load or to answer GetType yields Nothing, and the
                    ' search moves on to the next reference.
                    assMine = Assembly.LoadFrom(ref.Path)
                    tpFound = assMine.GetType(ceX.FullName)
                Catch
                    tpFound = Nothing
                End Try
                If Not tpFound Is Nothing Then Exit For
            Next

            'return if found
            If Not tpFound Is Nothing Then
                mm_WorkWithReflection = True
                Return tpFound
            End If
            Return tpReturn
        End Function
        ''' <summary>
        ''' Adds a node for the Type's BaseType under nodType and recurses. For a Type C deriving
        ''' from B, this yields B with System.Object nested below it. The chain ends when BaseType
        ''' is Nothing, as for Object or an interface.
        ''' </summary>
        Private Sub LoadBase(ByVal oType As System.Type, ByVal nodType As System.Windows.Forms.TreeNode)
            Dim nodCurrent As System.Windows.Forms.TreeNode
            Dim tpFound As System.Type

            tpFound = oType.BaseType

            If tpFound Is Nothing Then Exit Sub

            Dim oBase As CBase = New CBase
            oBase.InitInfo(tpFound, nodType.Tag.ToString, mm_bUseFullName)
            Try
                nodCurrent = AddNode(nodType, oBase.Key, oBase.Text)
            Catch
                nodCurrent = Nothing
            End Try

            If Not nodCurrent Is Nothing Then
                mm_colBases.Add(oBase.Key, oBase)
                LoadBaseAndInterfaces(tpFound, nodCurrent)
            End If
        End Sub
        Private Sub LoadInterfaces(ByVal oType As System.Type, ByVal nodCodeEl As System.Windows.Forms.TreeNode)
        End Sub
        ''' <summary>
        ''' A Nothing Type is ignored. Otherwise the base chain is loaded before interfaces.
        ''' </summary>
        Private Sub LoadBaseAndInterfaces(ByVal oType As System.Type, ByVal nodType As System.Windows.Forms.TreeNode)
            If Not oType Is Nothing Then
                LoadBase(oType, nodType)
                LoadInterfaces(oType, nodType)
            End If
        End Sub
#Region " Properties "

        ''' <summary>
        ''' Changing this value does not update existing captions; ChangeNodesTextAppearance must be
        ''' run for that. New CBase objects pick the value up through InitInfo.
        ''' </summary>
        Public Property UseFullName() As Boolean
            Get
                Return mm_bUseFullName
            End Get
            Set(ByVal Value As Boolean)
                mm_bUseFullName = Value
            End Set
        End Property

#End Region

        ''' <summary>
        ''' One base type shown in the tree, built from either a code-model element or a reflection
        ''' Type, depending on which InitInfo overload was called. Its Key is the node Tag and the
        ''' mm_colBases key. Its Members are the table GetMemberCode searches by member key.
        ''' </summary>
        Private Class CBase


            'local variables
            Private m_strText As String = ""
            Private m_strTag As String = ""
            ''' <summary>
            ''' Filled by the helpers' GetBaseMembers and looked up by member key in GetMemberCode.
            ''' </summary>
            Private m_colMembers As Collections.Hashtable
            Private m_strKey As String = ""
            ''' <summary>
            ''' Set only by the CodeElement overload of InitInfo; ChangeNodesTextAppearance and the
            ''' helpers choose the code-model path when it is not Nothing.
            ''' </summary>
            Private m_ceBase As CodeElement
            ''' <summary>
            ''' Set only by the Type overload of InitInfo.
            ''' </summary>
            Private m_tpBase As System.Type
            ''' <summary>
            ''' Changed only through UseFullName. InitInfo uses its own parameter to build the text
            ''' and leaves this field as it is.
            ''' </summary>
            Private m_bUseFullName As Boolean

            Public Sub New()
            End Sub


            Public Property UseFullName() As Boolean
                Get
                    Return m_bUseFullName
                End Get
                Set(ByVal Value As Boolean)
                    m_bUseFullName = Value
                End Set
            End Property

            Public ReadOnly Property Base_AsCodeEl() As CodeElement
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

            Public Property Members() As Collections.Hashtable
                Get
                    Return m_colMembers
                End Get
                Set(ByVal Value As Collections.Hashtable)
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

            ''' <summary>
            ''' The key is computed before the members, because the members are built with this
            ''' base's key as their parent key. The interface flag comes from the element's Kind.
            ''' </summary>
            Public Sub InitInfo(ByVal oBase As CodeElement, ByVal ParentKey As String, ByVal UseFullName As Boolean)
                m_ceBase = oBase
                m_strKey = EnvDTEHelper.GetKey(m_ceBase, ParentKey)
                m_strTag = EnvDTEHelper.GetControlLetter(m_ceBase)
                m_strText = EnvDTEHelper.GetText(m_ceBase, UseFullName)
                m_colMembers = EnvDTEHelper.GetBaseMembers(m_ceBase, m_strKey, m_ceBase.Kind = vsCMElement.vsCMElementInterface)
            End Sub
            ''' <summary>
            ''' Reflection counterpart of the code-model overload: same key-then-members order, with
            ''' the interface flag taken from Type.IsInterface.
            ''' </summary>
            Public Sub InitInfo(ByVal oBase As System.Type, ByVal ParentKey As String, ByVal UseFullName As Boolean)
                m_tpBase = oBase
                m_strKey = ReflectionHelper.GetKey(m_tpBase, ParentKey)
                m_strTag = ReflectionHelper.GetControlLetter(m_tpBase)
                m_strText = ReflectionHelper.GetText(m_tpBase, UseFullName)
                m_colMembers = ReflectionHelper.GetBaseMembers(m_tpBase, m_strKey, m_tpBase.IsInterface)
            End Sub

        End Class

        ''' <summary>
        ''' One member of a base type. ParentKey holds the owning base's key, so ParentKey, NewLine
        ''' and Key together form the override-list key.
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

            ''' <summary>
            ''' Overload detection is checked against the owning base element. The display text
            ''' always uses the short form.
            ''' </summary>
            Public Sub InitInfo(ByVal oMember As CodeElement, ByVal ceBase As CodeElement, ByVal ParentKey As String)
                m_ceMember = oMember
                m_strKey = EnvDTEHelper.GetKey(m_ceMember, ParentKey)
                m_strParentKey = ParentKey
                m_bCanBeOverriden = EnvDTEHelper.CanBeOverriden(m_ceMember)
                m_bHasOverloads = EnvDTEHelper.HasOverloads(oMember, ceBase)
                m_strTag = EnvDTEHelper.GetControlLetter(m_ceMember)
                m_strText = EnvDTEHelper.GetText(m_ceMember, False)
            End Sub
            ''' <summary>
            ''' Reflection counterpart; overloads are checked against the owning Type.
            ''' </summary>
            Public Sub InitInfo(ByVal oMember As MemberInfo, ByVal tpBase As System.Type, ByVal ParentKey As String)
                m_miMember = oMember
                m_strKey = ReflectionHelper.GetKey(m_miMember, ParentKey)
                m_strParentKey = ParentKey
                m_bCanBeOverriden = ReflectionHelper.CanBeOverriden(m_miMember)
                m_bHasOverloads = ReflectionHelper.HasOverloads(oMember, tpBase)
                m_strTag = ReflectionHelper.GetControlLetter(m_miMember)
                m_strText = ReflectionHelper.GetText(m_miMember)
            End Sub

            Public Property AsCodeElement() As CodeElement
                Get
                    Return m_ceMember
                End Get
                Set(ByVal Value As CodeElement)
                    m_ceMember = Value
                End Set
            End Property

            Public Property AsMemberInfo() As MemberInfo
                Get
                    Return m_miMember
                End Get
                Set(ByVal Value As MemberInfo)
                    m_miMember = Value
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
            ''' Three-underscore separator private to this helper. Override keys in this class use
            ''' NewLine instead, so the two formats differ.
            ''' </summary>
            Private Const m_Sep As String = "___"

            Public Sub New()
            End Sub

        End Class

    End Class

End Class
