Option Explicit On
Option Strict On

Imports System
Imports System.Xml
Imports System.IO

''' <summary>
''' Supplies xml file management for settings
''' </summary>
''' <remarks></remarks>
Public Class AppSettingsXml

    '*****************************************************************************
    '** Error messages
    '*****************************************************************************

    Private Const S_ERR_NotInitialized As String = "Object not properly initialized"
    Private Const S_ERR_InvalidFileName As String = "Invalid file name"
    Private Const S_ERR_InvalidFileFormat As String = "Invalid file format"
    Private Const S_ERR_ParserError As String = "Xml parser error"
    Private Const S_ERR_UnableToSaveFile As String = "Unable to save the file"
    Private Const S_ERR_ComponentFailure As String = "XmlSettings component failure"

    '*****************************************************************************
    '** Private definitions
    '*****************************************************************************

    Private m_bInitialized As Boolean
    Private m_bIsDirty As Boolean
    ''' <summary>
    ''' Document shape: &lt;sections&gt;&lt;section name="s"&gt;&lt;key
    ''' name="k"&gt;value&lt;/key&gt;&lt;/section&gt;&lt;/sections&gt;. Section and key names are
    ''' stored lowercase.
    ''' </summary>
    Private m_XmlDoc As XmlDocument
    Private m_FileName As String = ""
    Private m_XmlString As String = ""

    Public Sub New()
        m_XmlDoc = New System.Xml.XmlDocument
        ' With no resolver, external DTDs and entities are not fetched while loading.
        m_XmlDoc.XmlResolver = Nothing
        m_XmlDoc.PreserveWhitespace = False
    End Sub
    Public Sub New(ByVal sFileName As String)
        Me.New()
        ' Only stores the name. LoadFile must still be called before reading or writing settings.
        FileName = sFileName
    End Sub

    '*****************************************************************************
    '** Public interface
    '*****************************************************************************

    '** File name property -------------------------------------------------------------
    Public Property FileName() As String
        Get
            Return m_FileName
        End Get
        Set(ByVal Value As String)
            ' Surrounding spaces are removed, so " a.xml " is stored as "a.xml".
            m_FileName = Trim(Value)
        End Set
    End Property

    Public Property XmlString() As String
        Get
            ' Returns the document content even when not initialized.
            Return m_XmlDoc.InnerXml
        End Get
        Set(ByVal Value As String)
            ' Initialize
            m_bInitialized = False
            ' A failed parse leaves the object uninitialized and throws SyvoRixException with the
            ' XmlException inside. m_bIsDirty is cleared either way.
            m_bIsDirty = False
            Try
                m_XmlDoc.LoadXml(Value)
                m_bInitialized = True
            Catch e As XmlException
                Throw New SyvoRixException(e)
            End Try
        End Set
    End Property

    '** Returns the specified setting
    Public Function GetSetting(ByVal Section As String, ByVal Key As String, Optional ByVal [Default] As String = "") As String
        Dim sValue As String, oNode As XmlNode
        ' Without a loaded document the call shows a message and returns Nothing, not Default.
        If Not m_bInitialized Then
            MsgBox(S_ERR_NotInitialized, vbExclamation, "XmlSettings")
            Exit Function
        End If
        ' Initialize return variable
        sValue = [Default]
        ' Converts section and keys in lowercase
        Section = LCase(Section)
        ' Lowercasing makes lookups case-insensitive: "Editor"/"Font" and "editor"/"font" address
        ' the same key.
        Key = LCase(Key)
        ' Gets xml node
        oNode = m_XmlDoc.SelectSingleNode("sections/section[@name=" & XPathLiteral(Section) & "]/key[@name=" & XPathLiteral(Key) & "]")
        ' Gets level by level
        If Not (oNode Is Nothing) Then
            If oNode.HasChildNodes Then
                ' Reads the first child: the text of <key>v</key> gives "v". An empty key element
                ' returns Default.
                sValue = oNode.ChildNodes.Item(0).Value
            End If
        End If
        GetSetting = sValue
    End Function
    Public Sub SaveSetting(ByVal Section As String, ByVal Key As String, ByVal Value As String)
        Dim oSectionNode As XmlNode, oNode As XmlNode, oAttr As XmlAttribute
        If Not m_bInitialized Then
            MsgBox(S_ERR_NotInitialized, vbExclamation, "XmlSettings")
            Exit Sub
        End If
        ' An empty section is ignored. An empty key (below) still creates the section but writes
        ' no key.
        If Section.Length = 0 Then
            Exit Sub
        End If
        ' Converts section and keys in lowercase
        Section = LCase(Section)
        Key = LCase(Key)
        ' Gets section's node
        oSectionNode = GetNodeFromName(Section)
        ' New sections go at the end of the root element. They are then fetched again, so the rest
        ' works on the node inside the document.
        If oSectionNode Is Nothing Then
            ' Creates section node
            oSectionNode = m_XmlDoc.CreateElement("section")
            ' Creates section's name attribute 
            oAttr = m_XmlDoc.CreateAttribute("name")
            oAttr.Value = Section
            ' Inserts name attribute
            oSectionNode.Attributes.SetNamedItem(oAttr)
            ' Inserts section inside xml doc
            m_XmlDoc.DocumentElement.AppendChild(oSectionNode)
            ' Points to recently created section
            oSectionNode = GetNodeFromName(Section)
        End If
        ' Makes sure we are ready to write to the section node
        If Not (oSectionNode Is Nothing) Then
            'Check for the existence of a key element in the section tree
            If Key.Length > 0 Then
                oNode = GetNodeFromName(Section, Key)
                If Not (oNode Is Nothing) Then
                    'we get the node, lets change it value
                    If StrComp(oNode.InnerText, Value) <> 0 Then
                        oNode.InnerText = Value
                        m_bIsDirty = True
                    End If
                Else
                    ' Creates key node
                    oNode = m_XmlDoc.CreateElement("key")
                    ' Creates key's name attribute 
                    oAttr = m_XmlDoc.CreateAttribute("name")
                    oAttr.Value = Key
                    ' Inserts name attribute inside key node
                    oNode.Attributes.SetNamedItem(oAttr)
                    ' Inserts key inside section node
                    oSectionNode.AppendChild(oNode)
                    'now we set the value to the key
                    oNode.InnerText = Value
                    oNode = GetNodeFromName(Section, Key)
                    m_bIsDirty = True
                End If
            End If
        End If
    End Sub
    Public Sub LoadFile()
        Dim XmlWriter As XmlTextWriter = Nothing

        ' An empty file name shows a message and loads nothing, and the object stays
        ' uninitialized.
        If m_FileName.Length = 0 Then
            MsgBox(S_ERR_NotInitialized, vbExclamation, "XmlSettings")
            Exit Sub
        End If
        If Not File.Exists(m_FileName) Then
            ' For a missing file, create a skeleton with root <sections> and a <name> child, which
            ' section queries ignore. A null encoding makes the writer use UTF-8.
            XmlWriter = New XmlTextWriter(m_FileName, Nothing)
            XmlWriter.Formatting = Formatting.Indented
            XmlWriter.WriteStartDocument()
            XmlWriter.WriteStartElement("sections")
            XmlWriter.WriteElementString("name", "Xml settings file")
            XmlWriter.WriteEndElement()
            XmlWriter.WriteEndDocument()
            XmlWriter.Flush()
            XmlWriter.Close()
        End If

        Try
            ' Keep whitespace from the file so its indentation survives a save, unlike the
            ' constructor default.
            m_XmlDoc.PreserveWhitespace = True
            m_XmlDoc.Load(m_FileName)
            m_bInitialized = True
        Catch e As XmlException
            ' Only XML errors are wrapped. File access errors from Load pass through unchanged.
            Throw New SyvoRixException(e)
        End Try
    End Sub
    Public Sub SaveFile(Optional ByVal FileName As String = "")
        ' If this is a new entry file not previously opened by 'LoadFile' we can specify the file name
        If FileName.Length > 0 Then
            ' An explicit name saves unconditionally, even an uninitialized or unchanged document.
            ' m_FileName and the dirty flag stay as they were.
            Try
                m_XmlDoc.Save(FileName)
            Catch e As XmlException
                Throw New SyvoRixException(e)
            End Try
        Else
            ' If the class is initialized (the Xml object is correctly loaded) and if is dirty. 
            If m_bIsDirty And m_bInitialized Then
                ' Without a name, nothing is written unless a loaded document has unsaved changes.
                If m_FileName.Length > 0 Then
                    Try
                        m_XmlDoc.Save(m_FileName)
                        m_bIsDirty = False
                    Catch e As XmlException
                        Throw New SyvoRixException(e)
                    End Try
                Else
                    MsgBox(S_ERR_InvalidFileName, vbExclamation, "XmlSettings")
                    Exit Sub
                End If
            End If
        End If
    End Sub
    Public Sub DeleteSection(ByVal Section As String)
        'Gets section node
        Dim oNode As XmlNode = GetNodeFromName(LCase(Section))
        ' There is no initialization check here. A missing section is silently ignored.
        If Not (oNode Is Nothing) Then
            'If node section is found, delete it
            m_XmlDoc.DocumentElement.RemoveChild(oNode)
            ' File is now dirty
            m_bIsDirty = True
        End If
    End Sub
    Public Sub DeleteKey(ByVal Section As String, ByVal Key As String)
        Dim oNodeKey As XmlNode
        'Converts section and keys in lowercase
        Section = LCase(Section)
        Key = LCase(Key)
        Dim oNodeSection As XmlNode = GetNodeFromName(Section)
        If Not (oNodeSection Is Nothing) Then
            ' Deleting a missing key, or a key of a missing section, does nothing and leaves the
            ' dirty flag alone.
            oNodeKey = GetNodeFromName(Section, Key)
            If Not (oNodeKey Is Nothing) Then
                'If node key is found, delete it
                oNodeSection.RemoveChild(oNodeKey)
                ' File is now dirty
                m_bIsDirty = True
            End If
        End If
    End Sub
    ''' <summary>
    ''' Returns the section count and fills Sections with their names. With no sections, Sections is
    ''' Nothing and the result is 0. If not initialized, Sections is left untouched.
    ''' </summary>
    Public Function EnumerateAllSections(ByRef Sections() As String) As Long
        ' Checks if component is properly initialized
        If Not m_bInitialized Then
            MsgBox(S_ERR_NotInitialized, vbExclamation, "XmlSettings")
            Exit Function
        End If
        Dim nNumOfSections As Integer = 0
        'Clears parameter
        Sections = Nothing
        'Initialize return value
        EnumerateAllSections = nNumOfSections
        ' Looks for list of sections
        Dim oNodeList As XmlNodeList = m_XmlDoc.SelectNodes("sections/section")
        Dim oNode As XmlNode
        Dim oAttributes As XmlNamedNodeMap
        Dim i As Integer
        If Not (oNodeList Is Nothing) Then
            nNumOfSections = oNodeList.Count
            ' Collects the section list
            If nNumOfSections > 0 Then
                ' The upper bound is count - 1: 3 sections give ReDim Sections(2), and the count
                ' is restored to 3 after the loop.
                nNumOfSections = nNumOfSections - 1
                ReDim Sections(nNumOfSections)
                For i = 0 To nNumOfSections
                    oNode = oNodeList.Item(i)
                    oAttributes = oNode.Attributes
                    ' A section without a name attribute makes GetNamedItem return Nothing, and
                    ' this line throws.
                    Sections(i) = oAttributes.GetNamedItem("name").Value
                Next i
                nNumOfSections = nNumOfSections + 1
            End If
        End If
        EnumerateAllSections = nNumOfSections
    End Function
    ''' <summary>
    ''' Same contract as EnumerateAllSections, for the keys of one section. Section is matched
    ''' lowercased but not changed.
    ''' </summary>
    Public Function EnumerateAllKeys(ByRef Section As String, ByRef Keys() As String) As Long
        ' Checks if component is properly initialized
        If Not m_bInitialized Then
            MsgBox(S_ERR_NotInitialized, vbExclamation, "XmlSettings")
            Exit Function
        End If
        ' Initializes number of keys
        Dim nNumOfKeys As Integer = 0
        ' Clears parameter
        Keys = Nothing
        ' Initalize return value
        EnumerateAllKeys = nNumOfKeys
        ' Looks for list of sections
        Dim oNode As XmlNode = GetNodeFromName(LCase(Section))
        If Not (oNode Is Nothing) Then
            ' A missing or empty section returns 0 with Keys Nothing.
            If oNode.HasChildNodes Then
                ' Scans the section node and returns childnodes
                Dim oNodeList As XmlNodeList = oNode.SelectNodes("key")
                If Not (oNodeList Is Nothing) Then
                    nNumOfKeys = oNodeList.Count
                    ' Collects key list
                    If nNumOfKeys > 0 Then
                        Dim oAttributes As XmlNamedNodeMap
                        nNumOfKeys = nNumOfKeys - 1
                        ReDim Keys(nNumOfKeys)
                        Dim i As Integer
                        For i = 0 To nNumOfKeys
                            oAttributes = oNodeList.Item(i).Attributes
                            Keys(i) = oAttributes.GetNamedItem("name").Value
                        Next i
                        nNumOfKeys = nNumOfKeys + 1
                    End If
                End If
            End If
        End If
        ' Defines return value
        EnumerateAllKeys = nNumOfKeys
    End Function

    '*****************************************************************************
    '** Private methods
    '*****************************************************************************

    Private Function GetNodeFromName(ByVal Section As String, Optional ByVal Key As String = "") As XmlNode
        ' Makes sure the output pointer is nil'ed
        GetNodeFromName = Nothing
        ' Collects section tree
        If Key.Length = 0 Then
            ' Names are used as given. Callers lowercase them first to match the stored names.
            GetNodeFromName = m_XmlDoc.SelectSingleNode("sections/section[@name=" & XPathLiteral(Section) & "]")
        Else
            GetNodeFromName = m_XmlDoc.SelectSingleNode("sections/section[@name=" & XPathLiteral(Section) & "]/key[@name=" & XPathLiteral(Key) & "]")
        End If
    End Function

    Private Function XPathLiteral(ByVal Text As String) As String
        If Text.IndexOf("'"c) < 0 Then
            Return "'" & Text & "'"
        End If
        If Text.IndexOf(""""c) < 0 Then
            Return """" & Text & """"
        End If
        Return "concat('" & Text.Replace("'", "',""'"",'") & "')"
    End Function

End Class
