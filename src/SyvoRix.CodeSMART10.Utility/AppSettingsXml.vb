Imports System.Xml
Imports System.IO

''' <summary>
''' Settings are kept as &lt;sections&gt;&lt;section name="..."&gt;&lt;key
''' name="..."&gt;value&lt;/key&gt;&lt;/section&gt;&lt;/sections&gt;. Public members lowercase
''' section and key names before looking them up. Reads and writes need a prior LoadFile or
''' XmlString assignment; otherwise they show a message box and return "" or 0.
''' </summary>
Public Class AppSettingsXml

    ' ==============================================================
    ' DESCRIPTION: Class for accessing and managing an XML based
    '   Windows INI file. Offers all functions to enumerate, 
    '   access and modify XML nodes. 
    ' TARGET TYPE: General Class
    ' LANGUAGE: VisualBasic
    ' FRAMEWORK: .NET
    ' ==============================================================

    ' String constants for messages boxes
    Private Const S_ERR_NotInitialized As String = "Object not properly initialized"
    Private Const S_ERR_InvalidFileName As String = "Invalid file name"
    Private Const S_ERR_InvalidFileFormat As String = "Invalid file format"
    Private Const S_ERR_ParserError As String = "Xml parser error"
    Private Const S_ERR_UnableToSaveFile As String = "Unable to save the file"
    Private Const S_ERR_ComponentFailure As String = "XmlSettings component failure"

    ' Private class variables
    Private m_bInitialized As Boolean ' True if the class is properly initialized
    Private m_bIsDirty As Boolean ' True if file has been modified
    Private m_XmlDoc As XmlDocument ' Object that represent the XmlDocument
    Private m_FileName As String = ""   ' Full name of the settings file
    Private m_XmlString As String = ""  ' XmlString

    Public Sub New()
        Me.m_XmlDoc = New XmlDocument
        ' External resources such as DTDs are not fetched, because the resolver is cleared.
        Me.m_XmlDoc.PreserveWhitespace = False
        Me.m_XmlDoc.XmlResolver = Nothing
    End Sub

    Public Sub New(ByVal sFileName As String)
        Me.New()
        Me.FileName = sFileName
    End Sub

    Public Property FileName() As String

        Get
            Return m_FileName
        End Get
        Set(ByVal PassedValue As String)
            ' The name is trimmed, so an all-blank name becomes empty, and LoadFile then refuses
            ' it.
            m_FileName = Trim$(PassedValue)
        End Set
    End Property

    Public Property XmlString() As String
        Get
            Return Me.m_XmlDoc.InnerXml
        End Get
        Set(ByVal PassedValue As String)
            ' ====================================================
            ' DESCRIPTION: Loads an XML string; throws if
            '   the string is not well formatted
            ' PARAMETERS: String containing the XML document.
            ' ====================================================
            Me.m_bInitialized = False
            ' Initialization is cleared before parsing, so a malformed string leaves the object
            ' uninitialized. The dirty flag is reset, so a freshly loaded string is not written by
            ' SaveFile until something changes.
            Me.m_bIsDirty = False
            Try
                Me.m_XmlDoc.LoadXml(PassedValue)
                Me.m_bInitialized = True
            Catch e As XmlException
                ' Only XmlException is wrapped; any other exception propagates unchanged.
                Throw New SyvoRixException(e)
            End Try
        End Set
    End Property

    Public Function GetSetting(ByVal Section As String, ByVal Key As String, Optional ByVal [Default] As String = "") As String
        ' ====================================================
        ' DESCRIPTION: Gets a single key setting from the XML doc
        ' Syntax:
        '  GetSetting( "sections", "key")
        ' PARAMETERS: Section name, key name, default value
        ' RETURNS: The key value
        ' ====================================================
        Dim xmlNodeX As XmlNode

        ' Without initialization the result is "", not the supplied default.
        If Not Me.m_bInitialized Then
            MsgBox(S_ERR_NotInitialized, MsgBoxStyle.Exclamation, "XmlSettings")
            Return ""
        End If

        ' Set default value
        GetSetting = [Default]

        ' Make sure Section and Key tag names are lowercase
        Section = LCase$(Section)
        Key = LCase$(Key)

        ' Select the node
        xmlNodeX = Me.m_XmlDoc.SelectSingleNode("sections/section[@name=" & XPathLiteral(Section) & "]/key[@name=" & XPathLiteral(Key) & "]")

        ' Set result only if node does exist and has children
        If Not xmlNodeX Is Nothing Then
            ' Only the first child's Value is returned. <key name="k">abc</key> gives "abc". An
            ' empty <key name="k"/> has no children, so the default is returned.
            If xmlNodeX.HasChildNodes Then
                GetSetting = xmlNodeX.ChildNodes(0).Value
            End If
        End If

    End Function

    ''' <summary>
    ''' Value is stored as plain text, so "a &amp; b" is stored and read back as "a &amp; b".
    ''' </summary>
    Public Sub SaveSetting(ByVal Section As String, ByVal Key As String, ByVal Value As String)
        ' ====================================================
        ' DESCRIPTION: Saves a key setting in the XML document
        '   Syntax:
        '   SaveSetting "sections", "key", value
        ' PARAMETERS: Section name, key name, value
        ' ====================================================
        Dim xmlNodeSection, xmlNodeX As XmlNode
        Dim xmlAttr As XmlAttribute

        If Not Me.m_bInitialized Then
            MsgBox(S_ERR_NotInitialized, MsgBoxStyle.Exclamation, "XmlSettings")
            Exit Sub
        End If

        ' A valid parameter section is required
        ' key could be empty to add just the section
        If Section.Length = 0 Then
            ' An empty section name is silently ignored.
            Exit Sub
        End If

        ' convert both section and key names to lowercase, because
        ' xml is case sensitive and they become part of the XPath expression
        Section = LCase$(Section)
        Key = LCase$(Key)

        ' Search for Section node
        xmlNodeSection = GetNodeFromName(Section)

        ' If it's null, we have to create it
        If xmlNodeSection Is Nothing Then

            ' Create the new section node and its name attribute
            xmlNodeSection = m_XmlDoc.CreateElement("section")
            xmlAttr = m_XmlDoc.CreateAttribute("name")
            xmlAttr.Value = Section
            xmlNodeSection.Attributes.SetNamedItem(xmlAttr)

            ' append it as a child of the "sections" node, which is always
            ' the DocumentElement object
            m_XmlDoc.DocumentElement.AppendChild(xmlNodeSection)

            ' now create the xpath string and try again
            xmlNodeSection = GetNodeFromName(Section)

        End If

        ' if there is no section or the key is empty
        ' there is nothing more to do
        If xmlNodeSection Is Nothing OrElse Key.Length = 0 Then
            ' With an empty key, only the section is ensured to exist, and Value is ignored.
            Exit Sub
        End If

        ' at this point, the proper "section" node has been created
        ' Search the key within the section
        xmlNodeX = GetNodeFromName(Section, Key)

        ' if it does not exist, create it
        If xmlNodeX Is Nothing Then
            xmlNodeX = m_XmlDoc.CreateElement("key")
            xmlAttr = m_XmlDoc.CreateAttribute("name")
            xmlAttr.Value = Key
            xmlNodeX.Attributes.SetNamedItem(xmlAttr)
            ' New keys are appended after existing ones, so EnumerateAllKeys lists them in the
            ' order they were first saved.
            xmlNodeSection.AppendChild(xmlNodeX)

            ' Set again innerXml, so write again in the string we'll submit
            ' But the src node has to be created with CreateElement before
            ' putting the value, otherwise a simple text/plain node will be used
            ' and will raise an exception when the write method will write the
            ' node and then the value
            xmlNodeX.InnerText = Value

            ' Set again the xmlNodeX. Otherwise the node does not have children
            ' and the value is not inserted in the dom
            xmlNodeX = GetNodeFromName(Section, Key)

            ' Setting InnerXml string updates the XmlDoc's internal state
            Me.m_bIsDirty = True

        Else
            ' Key does exist, but is the key value different than the old one?
            ' We have to avoid flagging xmlDoc as dirty if not required
            ' Since xmlNodeX has just one child node it's enough to test its value
            If StrComp(xmlNodeX.InnerText, Value) <> 0 Then
                ' Key does exist, set its value
                ' Setting InnerText string updates the XmlDoc's internal state
                xmlNodeX.InnerText = Value
                ' Only a changed value marks the document dirty. The comparison is case-sensitive
                ' on the text, so "A" and "a" count as different.
                Me.m_bIsDirty = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' If the file is missing, a skeleton with a &lt;sections&gt; root is written first and then
    ''' loaded.
    ''' </summary>
    Public Sub LoadFile()
        ' ====================================================
        ' DESCRIPTION: Loads the XML document from disk
        ' ====================================================
        Dim writer As XmlTextWriter

        If Me.m_FileName.Length = 0 Then
            ' An empty file name reports "not initialized" and leaves the current document and
            ' state untouched.
            MsgBox(S_ERR_NotInitialized, MsgBoxStyle.Exclamation, "XmlSettings")
            Exit Sub
        End If

        If Not File.Exists(Me.m_FileName) Then

            ' Let's create the file and the main node
            writer = New XmlTextWriter(Me.m_FileName, Nothing)
            writer.Formatting = Formatting.Indented
            writer.WriteStartDocument()
            writer.WriteStartElement("sections")
            ' This <name> element is not a section, so EnumerateAllSections does not list it.
            writer.WriteElementString("name", "Xml settings file")
            writer.WriteEndElement()
            writer.WriteEndDocument()
            writer.Flush()
            writer.Close()
        End If

        Try
            ' Whitespace is preserved here, unlike in the constructor, so the file's existing
            ' indentation survives a save.
            Me.m_XmlDoc.PreserveWhitespace = True
            Me.m_XmlDoc.Load(Me.m_FileName)
            Me.m_bInitialized = True
        Catch e As XmlException
            ' IO failures such as a locked or inaccessible file are not XmlException and propagate
            ' as they are.
            Throw New SyvoRixException(e)
        End Try
    End Sub

    ''' <summary>
    ''' With an explicit name, the document is always written there, whatever the dirty or
    ''' initialized state. The dirty flag and FileName are left unchanged. Without a name, the
    ''' document is written to FileName only when dirty and initialized.
    ''' </summary>
    Public Sub SaveFile(Optional ByVal FileName As String = "")
        ' ====================================================
        ' DESCRIPTION: Saves the XML document to disk
        ' PARAMETERS: Alternate file name
        ' ====================================================
        If FileName.Length > 0 Then
            ' Save the specified file
            Try
                Me.m_XmlDoc.Save(FileName)
            Catch e As XmlException
                Throw New SyvoRixException(e)
            End Try
        Else
            ' If DOM is not dirty, nothing to write
            If Not Me.m_bIsDirty Then
                Exit Sub ' DOM has not been modified, no need to write
            End If

            If Me.m_bInitialized Then
                If Me.m_FileName.Length > 0 Then
                    Try
                        ' update xmlDoc's internal state
                        Me.m_XmlDoc.Save(Me.m_FileName)
                        ' The flag is cleared only after a successful save, so a failed save is
                        ' attempted again on the next call.
                        Me.m_bIsDirty = False
                    Catch e As XmlException
                        Throw New SyvoRixException(e)
                    End Try
                Else
                    ' The dirty flag stays set, so a later call can still write once a name is
                    ' given.
                    MsgBox(S_ERR_InvalidFileName, MsgBoxStyle.Exclamation, "XmlSettings")
                End If
            End If
        End If
    End Sub

    Public Sub DeleteSection(ByVal Section As String)
        ' ====================================================
        ' DESCRIPTION: Deletes the entire specified section
        ' PARAMETERS: The section name
        ' ====================================================
        Dim xmlNodeX As XmlNode

        ' Looks for the specified section
        xmlNodeX = GetNodeFromName(LCase$(Section))

        ' if it does not exist go away
        If xmlNodeX Is Nothing Then
            ' A missing section is a no-op and does not mark the document dirty. No initialization
            ' check is made here.
            Exit Sub
        End If

        ' Since this is a root level node, it's easy to remove it
        Me.m_XmlDoc.DocumentElement.RemoveChild(xmlNodeX)
        Me.m_bIsDirty = True

    End Sub

    Public Sub DeleteKey(ByVal Section As String, ByVal Key As String)
        ' ====================================================
        ' DESCRIPTION: Deletes the specified key 
        ' (Section name is a required parameter)
        ' PARAMETERS: The section and key names
        ' ====================================================
        Dim xmlNodeParent, xmlNodeX As XmlNode

        Section = LCase$(Section)
        Key = LCase$(Key)

        ' Looks for parent node
        xmlNodeParent = GetNodeFromName(Section)

        ' If parent does not exist there is nothing to remove
        If xmlNodeParent Is Nothing Then
            ' A missing section or key is a no-op and leaves the dirty flag alone.
            Exit Sub
        End If

        ' Looks for the node to be deleted
        xmlNodeX = GetNodeFromName(Section, Key)

        ' If it does not exist go away
        If xmlNodeX Is Nothing Then
            Exit Sub
        End If

        ' At this point the node and its parent do exist

        ' Delete the specified child node
        xmlNodeParent.RemoveChild(xmlNodeX)
        Me.m_bIsDirty = True

    End Sub

    ''' <summary>
    ''' Returns the count. The array is sized exactly to it: 3 sections give ReDim Sections(2) and a
    ''' result of 3. With no sections, Sections becomes Nothing. When uninitialized, it returns 0
    ''' before touching the array.
    ''' </summary>
    Public Function EnumerateAllSections(ByRef Sections() As String) As Long
        ' ====================================================
        ' DESCRIPTION: Enumerates all section names
        ' PARAMETERS: Array of returned strings
        ' RETURNS: The number of array elements filled
        ' ====================================================
        Dim nStored As Integer = 0
        Dim xmlNodeList As XmlNodeList
        Dim xmlAttrMap As XmlNamedNodeMap
        Dim i As Integer

        If Not Me.m_bInitialized Then
            MsgBox(S_ERR_NotInitialized, MsgBoxStyle.Exclamation, "XmlSettings")
            Return 0
        End If

        Sections = Nothing
        EnumerateAllSections = nStored
        xmlNodeList = Me.m_XmlDoc.SelectNodes("sections/section")

        ' If no nodes are found return null
        If Not xmlNodeList Is Nothing Then

            ' See how many we are dealing with
            nStored = xmlNodeList.Count
            If nStored > 0 Then

                ' Redimension the array of strings
                ' to contain all the required section names
                nStored -= 1
                ReDim Sections(nStored)

                ' Now we can enumerate the sections
                For i = 0 To nStored
                    ' Retrieve the attribute
                    xmlAttrMap = xmlNodeList.Item(i).Attributes
                    Sections(i) = xmlAttrMap.GetNamedItem("name").Value
                Next

                ' Adjust for return value
                nStored += 1
            End If
        End If

        Return nStored

    End Function

    Public Function EnumerateAllKeys(ByRef Section As String, ByRef Keys() As String) As Long
        ' ====================================================
        ' DESCRIPTION: Enumerates all key names within a section
        ' PARAMETERS: Section name, array of returned strings
        ' RETURNS: The number of array elements filled
        ' ====================================================
        Dim nStored As Integer = 0
        Dim xmlNodeSection As XmlNode
        Dim xmlNodeList As XmlNodeList
        Dim xmlAttrMap As XmlNamedNodeMap
        Dim i As Integer

        If Not Me.m_bInitialized Then
            MsgBox(S_ERR_NotInitialized, MsgBoxStyle.Exclamation, "XmlSettings")
            Return 0
        End If

        Keys = Nothing
        EnumerateAllKeys = nStored ' Asume failure

        xmlNodeSection = GetNodeFromName(LCase$(Section))

        ' If the node does not exist get out
        ' Also test children nodes since it can't contain any children
        If Not xmlNodeSection Is Nothing Then
            ' Whitespace text alone makes HasChildNodes True. The "key" selection below then finds
            ' nothing, and 0 is returned.
            If xmlNodeSection.HasChildNodes Then

                ' Retrieve a list of keys nodes
                xmlNodeList = xmlNodeSection.SelectNodes("key")

                ' If no nodes are found return null
                If Not xmlNodeList Is Nothing Then

                    ' See how many we are dealing with
                    nStored = xmlNodeList.Count
                    If nStored > 0 Then

                        ' Redimension the array of strings
                        ' to contain all the required key names
                        nStored -= 1
                        ReDim Keys(nStored)

                        ' Now we can enumerate the keys
                        For i = 0 To nStored
                            ' Retrieve the attribute
                            xmlAttrMap = xmlNodeList(i).Attributes
                            Keys(i) = xmlAttrMap.GetNamedItem("name").Value
                        Next

                        ' Adjust for return value
                        nStored += 1
                    End If
                End If
            End If
        End If
        Return nStored

    End Function

    ' retrieves a node from the document object model
    Private Function GetNodeFromName(ByVal Section As String, Optional ByVal Key As String = "") As XmlNode
        ' Find the Xml node 
        Dim xmlNodeX As XmlNode = Nothing
        ' No case conversion happens here, so callers pass lowercased names.
        If Key.Length = 0 Then
            xmlNodeX = m_XmlDoc.SelectSingleNode("sections/section[@name=" & XPathLiteral(Section) & "]")
        Else
            xmlNodeX = m_XmlDoc.SelectSingleNode("sections/section[@name=" & XPathLiteral(Section) & "]/key[@name=" & XPathLiteral(Key) & "]")
        End If
        GetNodeFromName = xmlNodeX
    End Function

    ' quotes a section or key name for an XPath query, also when it holds an apostrophe
    Private Function XPathLiteral(ByVal Text As String) As String
        If Text.IndexOf("'"c) < 0 Then Return "'" & Text & "'"
        If Text.IndexOf(""""c) < 0 Then Return """" & Text & """"
        Return "concat('" & Text.Replace("'", "',""'"",'") & "')"
    End Function

End Class
