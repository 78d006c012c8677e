Imports EnvDTE

Imports System.Xml



''' <summary>
''' XmlSettings component
''' </summary>
''' <remarks>XmlSettings component saves and loads the Xml settings file
''' and reads and writes its settings</remarks>
Public Class AppSettingsXml
	Private Const S_ERR_NotInitialized As String = "Object not properly initialized"
	Private Const S_ERR_InvalidFileName As String = "Invalid file name"
	Private Const S_ERR_InvalidFileFormat As String = "Invalid file format"
	Private Const S_ERR_ParserError As String = "Xml parser error"
	Private Const S_ERR_UnableToSaveFile As String = "Unable to save the file"
	Private Const S_ERR_ComponentFailure As String = "XmlSettings component failure"
	''' <summary>
	''' Set only after a successful LoadFile or XmlString parse; GetSetting, SaveSetting and the
	''' enumerators check it, DeleteSection and DeleteKey do not.
	''' </summary>
	Private m_bInitialized As Boolean
	''' <summary>
	''' Raised by every change to the document; SaveFile without a name writes only while it is
	''' set.
	''' </summary>
	Private m_bIsDirty As Boolean
	Private m_XmlDoc As XmlDocument
	Private m_FileName As String = ""
	Private m_XmlString As String = ""

	''' <summary>
	''' Default constructor for the XmlSettings class
	''' </summary>
	Public Sub New()
		m_XmlDoc = New XmlDocument
		m_XmlDoc.PreserveWhitespace = False
		' No external resources such as DTDs or entities are fetched while a document is
		' loaded.
		m_XmlDoc.XmlResolver = Nothing
	End Sub

	''' <summary>
	''' Overloaded constructor allowing to specify a settings XML
	''' file in the parameter, which is equivalent of changing
	''' the FileName property after object creation
	''' </summary>
	''' <param name="sFileName">Name of the XML settings file</param>
	Public Sub New(ByVal sFileName As String)
		Me.New()
		FileName = sFileName
	End Sub

	''' <summary>
	''' FileName property specifies the name and the path of
	''' the XML settings file. After you set this property,
	''' you need to call LoadFile or LoadXmlString method to
	''' load the settings file/string
	''' </summary>
	''' <value>Name of the XML file containing settings</value>
	''' <returns>Current name of the XML settings file</returns>
	Public Property FileName() As String
		Get
			Return Me.m_FileName
		End Get
		Set(ByVal Value As String)
			' The name is trimmed, so an all-blank name becomes empty and LoadFile then
			' refuses it.
			Me.m_FileName = Trim(Value)
		End Set
	End Property

	''' <summary>
	''' XmlString property returns or sets the string representation
	''' of settings XML document. 
	''' </summary>
	''' <value>XML string containing settings</value>
	''' <returns>Current XML string of the settings document</returns>
	''' <exception cref="SyvoRixException">Thrown if the XML string
	''' cannot be parsed</exception>
	Public Property XmlString() As String
		Get
			Return m_XmlDoc.InnerXml
		End Get
		Set(ByVal Value As String)
			' Both flags are cleared before parsing, so after a parse error the object stays
			' uninitialized and reads show the not-initialized message.
			m_bInitialized = False
			m_bIsDirty = False

			Try
				m_XmlDoc.LoadXml(Value)
				m_bInitialized = True
			Catch ex As XmlException
				Throw New SyvoRixException(ex)
			End Try
		End Set
	End Property

	''' <summary>
	''' Returns setting specified by a section and key parameters
	''' </summary>
	''' <param name="Section">Key section</param>
	''' <param name="Key">Key name</param>
	''' <param name="Default">Default value to return if setting
	''' is not fouond</param>
	''' <returns>Current settings value</returns>
	Public Function GetSetting(ByVal Section As String, ByVal Key As String, _
		 Optional ByVal [Default] As String = "") As String

		Dim xmlnodeX As XmlNode
		Dim sRet As String

		' When not initialized, an empty string is returned, not Default.
		If Not m_bInitialized Then
			MsgBox(S_ERR_NotInitialized, MsgBoxStyle.Exclamation, "XmlSettings")
			Return ""
		End If

		sRet = [Default]
		' Names are lower-cased here and in SaveSetting, so lookups ignore case for names
		' written through SaveSetting.
		Section = LCase(Section)
		Key = LCase(Key)
		xmlnodeX = m_XmlDoc.SelectSingleNode("sections/section[@name=" & _
			 XPathLiteral(Section) & "]/key[@name=" & XPathLiteral(Key) & "]")

		If Not xmlnodeX Is Nothing Then
			' A key with no child nodes, such as one saved with an empty value, returns
			' Default.
			If xmlnodeX.HasChildNodes Then
				' Only the first child's Value is read; a value written as markup may have
				' produced several children.
				sRet = xmlnodeX.ChildNodes.Item(0).Value
			End If
		End If

		Return sRet
	End Function

	''' <summary>
	''' Saves value in the settings cache and XML DOM structure
	''' </summary>
	''' <param name="Section">Key section</param>
	''' <param name="Key">Key name</param>
	''' <param name="Value">Key value</param>
	''' <remarks>It is programmer's responsibility to make sure the
	''' XmlSettings object is properly initialized</remarks>
	Public Sub SaveSetting(ByVal Section As String, ByVal Key As String, ByVal [Value] As String)

		Dim attX As XmlAttribute
		Dim xmlnodeSection As XmlNode
		Dim xmlnodeKey As XmlNode

		If Not m_bInitialized Then
			MsgBox(S_ERR_NotInitialized, MsgBoxStyle.Exclamation, "XmlSettings")
			Return
		End If

		' An empty section name is ignored without any message.
		If Section.Length = 0 Then
			Return
		End If

		Section = LCase(Section)
		Key = LCase(Key)

		' Check whether the section node already exists
		xmlnodeSection = Me.GetNodeFromName(Section)

		If xmlnodeSection Is Nothing Then
			xmlnodeSection = m_XmlDoc.CreateElement("section")
			attX = m_XmlDoc.CreateAttribute("name")
			attX.Value = Section

			xmlnodeSection.Attributes.SetNamedItem(CType(attX, XmlNode))
			' New sections go under the document element; lookups only find sections under a
			' root named "sections", which LoadFile creates for a new file.
			m_XmlDoc.DocumentElement.AppendChild(xmlnodeSection)

			' Retrieve the section new node
			xmlnodeSection = Me.GetNodeFromName(Section)
		End If

		If Not xmlnodeSection Is Nothing Then
			' With an empty key, the section is still created if missing, but no key is
			' written.
			If Key.Length > 0 Then
				' Get key node if exists
				xmlnodeKey = Me.GetNodeFromName(Section, Key)

				If Not xmlnodeKey Is Nothing Then
					' Key exists, check for value
					If StrComp(xmlnodeKey.InnerText, [Value], CompareMethod.Binary) <> 0 Then
						' The value is escaped before it is assigned as InnerXml, so it is
						' stored as plain text.
						xmlnodeKey.InnerXml = System.Security.SecurityElement.Escape([Value])

						m_bIsDirty = True
					End If
				Else
					' Create key node and set its value
					xmlnodeKey = m_XmlDoc.CreateElement("key")
					attX = m_XmlDoc.CreateAttribute("name")
					attX.Value = Key

					' Insert the new key into section node
					xmlnodeKey.Attributes.SetNamedItem(CType(attX, XmlNode))
					xmlnodeSection.AppendChild(xmlnodeKey)

					xmlnodeKey.InnerXml = System.Security.SecurityElement.Escape([Value])

					' Retrieve key new node
					xmlnodeKey = Me.GetNodeFromName(Section, Key)

					m_bIsDirty = True
				End If
			End If
		End If
	End Sub

	''' <summary>
	''' This routine load the XML settings file.
	''' </summary>
	''' <exception cref="SyvoRixException">Thrown if the XML file
	''' cannot be parsed</exception>
	Public Sub LoadFile()
		Dim writer As XmlTextWriter = Nothing

		If m_FileName.Length = 0 Then
			MsgBox(S_ERR_NotInitialized, MsgBoxStyle.Exclamation, "XmlSettings")
			Return
		End If

		' A missing file is first created with an empty "sections" root, so the first load of
		' a new path succeeds with no settings.
		If Not System.IO.File.Exists(m_FileName) Then
			writer = New XmlTextWriter(m_FileName, Nothing)

			writer.Formatting = Formatting.Indented
			writer.WriteStartDocument()
			writer.WriteStartElement("sections")
			' This "name" element is not a section, so the enumerators and lookups never see
			' it.
			writer.WriteElementString("name", "Xml settings file")
			writer.WriteEndElement()
			writer.WriteEndDocument()
			writer.Flush()
			writer.Close()
		End If

		Try
			' Whitespace is kept on load so the indented layout survives a later save.
			m_XmlDoc.PreserveWhitespace = True
			m_XmlDoc.Load(m_FileName)

			m_bInitialized = True
		Catch xmlExc As XmlException
			Throw New SyvoRixException(xmlExc)
		End Try
	End Sub

	''' <summary>
	''' This routine saves the XML settings file if the object is
	''' initialized and settings cache has been dirtied
	''' </summary>
	''' <exception cref="SyvoRixException">Thrown if the XML file
	''' cannot be saved (unknown file name, invalid DOM etc)</exception>
	Public Overloads Sub SaveFile(Optional ByVal FileName As String = "")
		' Saving under an explicit name ignores the dirty and initialized flags, leaves the
		' dirty flag set and does not change FileName.
		If FileName.Length > 0 Then
			Try
				m_XmlDoc.Save(FileName)
			Catch xmlExc As XmlException
				Throw New SyvoRixException(xmlExc)
			End Try

			Return
		End If

		If Not (m_bIsDirty And m_bInitialized) Then
			Return
		End If

		If m_FileName.Length > 0 Then
			Try
				m_XmlDoc.Save(m_FileName)
				' The dirty flag is cleared only after the save succeeds.
				m_bIsDirty = False
			Catch xmlExc As XmlException
				Throw New SyvoRixException(xmlExc)
			End Try
		Else
			MsgBox(S_ERR_InvalidFileName, MsgBoxStyle.Exclamation, "XmlSettings")
		End If
	End Sub

	''' <summary>
	''' This routine deletes settings section
	''' </summary>
	''' <param name="Section">Settings section to be deleted</param>
	Public Sub DeleteSection(ByVal Section As String)
		Dim nodeX As XmlNode

		' On a document that was never loaded the lookup finds nothing, so this is a no-op.
		nodeX = Me.GetNodeFromName(LCase(Section))

		If Not nodeX Is Nothing Then
			m_XmlDoc.DocumentElement.RemoveChild(nodeX)

			m_bIsDirty = True
		End If
	End Sub

	''' <summary>
	''' This routine deletes settings key
	''' </summary>
	''' <param name="Section">Settings section</param>
	''' <param name="Key">Settings key to be deleted</param>
	Public Sub DeleteKey(ByVal Section As String, ByVal Key As String)
		Dim nodeSection As XmlNode
		Dim nodeKey As XmlNode

		Section = LCase(Section)
		Key = LCase(Key)
		nodeSection = Me.GetNodeFromName(Section)

		If nodeSection Is Nothing Then
			Return
		End If

		nodeKey = Me.GetNodeFromName(Section, Key)

		If Not nodeKey Is Nothing Then
			nodeSection.RemoveChild(nodeKey)

			m_bIsDirty = True
		End If
	End Sub

	''' <summary>
	''' This routine enumerates all settings sections into array
	''' and returns the function array size
	''' </summary>
	''' <param name="Sections">String array to receive section name 
	''' (passed by reference)</param>
	''' <returns>Number of Sections found</returns>
	''' <remarks>Function returns 0 if there are no sectins or
	''' 0-based array size</remarks>
	Public Function EnumerateAllSections(ByRef Sections() As String) As Long
		Dim collX As XmlNodeList
		Dim iLoop As Integer
		Dim iSections As Integer = 0

		If Not m_bInitialized Then
			MsgBox(S_ERR_NotInitialized, MsgBoxStyle.Exclamation, "XmlSettings")
			' Returning Nothing from a Long function yields 0.
			Return Nothing
		End If

		' Sections is reset so a caller getting 0 receives no array.
		Sections = Nothing
		EnumerateAllSections = iSections

		collX = m_XmlDoc.SelectNodes("sections/section")
		If Not collX Is Nothing Then
			iSections = collX.Count

			If iSections > 0 Then
				' Example: 3 sections give ReDim Sections(2), indices 0 to 2, and the function
				' returns 3.
				iSections = iSections - 1
				ReDim Sections(iSections)

				With collX
					For iLoop = 0 To iSections
						Dim Node As XmlNode = .Item(iLoop)
						Dim Attributes As XmlNamedNodeMap = Node.Attributes

						' Every section element must carry a name attribute.
						Sections(iLoop) = Attributes.GetNamedItem("name").Value
					Next
				End With

				iSections = iSections + 1
			End If
		End If

		Return iSections
	End Function

	''' <summary>
	''' This routine enumerates all settings keys into array
	''' and returns the function array size
	''' </summary>
	''' <param name="Section">Section name</param>
	''' <param name="Keys">String array to receive section names 
	''' (passed by reference)</param>
	''' <returns>Number of Keys found</returns>
	''' <remarks>Function returns 0 if there are no keys in the
	''' section or 0-based array size</remarks>
	Public Function EnumerateAllKeys(ByRef Section As String, ByRef Keys() As String) As Long
		Dim collX As XmlNodeList
		Dim iLoop As Integer
		Dim iKeys As Integer = 0

		If Not m_bInitialized Then
			MsgBox(S_ERR_NotInitialized, MsgBoxStyle.Exclamation, "XmlSettings")
			Return Nothing
		End If

		Keys = Nothing
		EnumerateAllKeys = iKeys

		' Section is only read here although passed ByRef; the caller's string is not changed.
		Dim nodeX As XmlNode = GetNodeFromName(LCase(Section))

		If Not nodeX Is Nothing Then
			If nodeX.HasChildNodes Then
				collX = nodeX.SelectNodes("key")

				If Not collX Is Nothing Then
					iKeys = collX.Count

					If iKeys > 0 Then
						iKeys = iKeys - 1
						ReDim Keys(iKeys)

						For iLoop = 0 To iKeys
							Dim Attributes As XmlNamedNodeMap = collX.Item(iLoop).Attributes

							Keys(iLoop) = Attributes.GetNamedItem("name").Value
						Next

						iKeys = iKeys + 1
					End If
				End If
			End If
		End If

		Return iKeys
	End Function

	''' <summary>
	''' This routine retrieves a XmlNode from DOM document
	''' </summary>
	''' <param name="Section">Section name</param>
	''' <param name="Key">Key name</param>
	''' <returns>XmlNode object or Nothing</returns>
	''' <remarks>Due to lack of indexing into child nodes 
	''' XmlSettings uses XPath technique</remarks>
	Private Function GetNodeFromName(ByVal Section As String, _
		 Optional ByVal Key As String = "") As XmlNode
		Dim nodeX As XmlNode = Nothing

		' An empty key selects the section node; otherwise the key node inside that section.
		If Key.Length = 0 Then
			nodeX = m_XmlDoc.SelectSingleNode("sections/section[@name=" + _
				XPathLiteral(Section) + "]")
		Else
			nodeX = m_XmlDoc.SelectSingleNode("sections/section[@name=" + _
				XPathLiteral(Section) + "]/key[@name=" + XPathLiteral(Key) + "]")
		End If

		Return nodeX
	End Function

	''' <summary>
	''' Quotes a section or key name for an XPath query, also when it holds an apostrophe.
	''' </summary>
	Private Function XPathLiteral(ByVal Text As String) As String
		If Text.IndexOf("'"c) < 0 Then Return "'" & Text & "'"
		If Text.IndexOf(""""c) < 0 Then Return """" & Text & """"
		Return "concat('" & Text.Replace("'", "',""'"",'") & "')"
	End Function

End Class
