Imports System.ComponentModel
Imports EnvDTE

Imports SyvoRix.CodeSMART2008_2K5.Globals

Partial Friend Class TypeMemberOverride
	Inherits System.Windows.Forms.Form

	' objects

	' active document as TextDocument

#Region " Windows Form Designer generated code "

	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(TypeMemberOverride))
        Me.pnlPanel1 = New System.Windows.Forms.Panel
        Me.lst = New System.Windows.Forms.ListView
        Me.ColumnHeader1 = New System.Windows.Forms.ColumnHeader
        Me.imageList = New System.Windows.Forms.ImageList(Me.components)
        Me.splitter1 = New System.Windows.Forms.Splitter
        Me.tvw = New System.Windows.Forms.TreeView
        Me.btnCancel = New System.Windows.Forms.Button
        Me.btnInsert = New System.Windows.Forms.Button
        Me.btnHelp = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.chkUseFullName = New System.Windows.Forms.CheckBox
        Me.Label8 = New System.Windows.Forms.Label
        Me.chkEncloseTheInsertedTextInARegion = New System.Windows.Forms.CheckBox
        Me.chkGenerateComments = New System.Windows.Forms.CheckBox
        Me.frameTitle = New System.Windows.Forms.GroupBox
        Me.lblHint = New System.Windows.Forms.Label
        Me.lblStatic = New System.Windows.Forms.Label
        Me.lblExplanation = New System.Windows.Forms.Label
        Me.lblLabel2 = New System.Windows.Forms.Label
        Me.llbAllOn = New System.Windows.Forms.LinkLabel
        Me.llbAllOff = New System.Windows.Forms.LinkLabel
        Me.lblLabel1 = New System.Windows.Forms.Label
        Me.lblLabel3 = New System.Windows.Forms.Label
        Me.lblLabel4 = New System.Windows.Forms.Label
        Me.btnStandards = New System.Windows.Forms.Button
        Me.pnlPanel1.SuspendLayout()
        Me.frameTitle.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlPanel1
        '
        Me.pnlPanel1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlPanel1.Controls.Add(Me.lst)
        Me.pnlPanel1.Controls.Add(Me.splitter1)
        Me.pnlPanel1.Controls.Add(Me.tvw)
        Me.pnlPanel1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.pnlPanel1.Location = New System.Drawing.Point(8, 110)
        Me.pnlPanel1.Name = "pnlPanel1"
        Me.pnlPanel1.Size = New System.Drawing.Size(648, 290)
        Me.pnlPanel1.TabIndex = 5
        '
        'lst
        '
        Me.lst.CheckBoxes = True
        Me.lst.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1})
        Me.lst.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lst.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.lst.Location = New System.Drawing.Point(209, 0)
        Me.lst.Name = "lst"
        Me.lst.Size = New System.Drawing.Size(439, 290)
        Me.lst.SmallImageList = Me.imageList
        Me.lst.TabIndex = 7
        Me.lst.UseCompatibleStateImageBehavior = False
        Me.lst.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Name = "ColumnHeader1"
        '
        'imageList
        '
        Me.imageList.ImageStream = CType(resources.GetObject("imageList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imageList.TransparentColor = System.Drawing.Color.Lime
        Me.imageList.Images.SetKeyName(0, "Class.bmp")
        Me.imageList.Images.SetKeyName(1, "Function.bmp")
        Me.imageList.Images.SetKeyName(2, "Property.bmp")
        Me.imageList.Images.SetKeyName(3, "Event.bmp")
        '
        'splitter1
        '
        Me.splitter1.Location = New System.Drawing.Point(206, 0)
        Me.splitter1.Name = "splitter1"
        Me.splitter1.Size = New System.Drawing.Size(3, 290)
        Me.splitter1.TabIndex = 8
        Me.splitter1.TabStop = False
        '
        'tvw
        '
        Me.tvw.Dock = System.Windows.Forms.DockStyle.Left
        Me.tvw.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tvw.ImageIndex = 0
        Me.tvw.ImageList = Me.imageList
        Me.tvw.Location = New System.Drawing.Point(0, 0)
        Me.tvw.Name = "tvw"
        Me.tvw.SelectedImageIndex = 0
        Me.tvw.ShowPlusMinus = False
        Me.tvw.ShowRootLines = False
        Me.tvw.Size = New System.Drawing.Size(206, 290)
        Me.tvw.TabIndex = 5
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnCancel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnCancel.Location = New System.Drawing.Point(592, 513)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(66, 23)
        Me.btnCancel.TabIndex = 17
        Me.btnCancel.Text = "&Cancel"
        '
        'btnInsert
        '
        Me.btnInsert.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnInsert.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnInsert.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnInsert.Location = New System.Drawing.Point(521, 513)
        Me.btnInsert.Name = "btnInsert"
        Me.btnInsert.Size = New System.Drawing.Size(66, 23)
        Me.btnInsert.TabIndex = 16
        Me.btnInsert.Text = "&Insert >>"
        '
        'btnHelp
        '
        Me.btnHelp.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnHelp.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnHelp.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnHelp.Location = New System.Drawing.Point(6, 513)
        Me.btnHelp.Name = "btnHelp"
        Me.btnHelp.Size = New System.Drawing.Size(66, 23)
        Me.btnHelp.TabIndex = 14
        Me.btnHelp.Text = "&Help"
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(9, 73)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(192, 20)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "Members to override:"
        '
        'chkUseFullName
        '
        Me.chkUseFullName.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chkUseFullName.Checked = True
        Me.chkUseFullName.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkUseFullName.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkUseFullName.Location = New System.Drawing.Point(8, 406)
        Me.chkUseFullName.Name = "chkUseFullName"
        Me.chkUseFullName.Size = New System.Drawing.Size(228, 18)
        Me.chkUseFullName.TabIndex = 8
        Me.chkUseFullName.Text = "&Use fully qualified names for base types"
        '
        'Label8
        '
        Me.Label8.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.Location = New System.Drawing.Point(8, 439)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(136, 13)
        Me.Label8.TabIndex = 10
        Me.Label8.Text = "Code insertion options:"
        '
        'chkEncloseTheInsertedTextInARegion
        '
        Me.chkEncloseTheInsertedTextInARegion.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chkEncloseTheInsertedTextInARegion.Checked = True
        Me.chkEncloseTheInsertedTextInARegion.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkEncloseTheInsertedTextInARegion.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkEncloseTheInsertedTextInARegion.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkEncloseTheInsertedTextInARegion.Location = New System.Drawing.Point(8, 479)
        Me.chkEncloseTheInsertedTextInARegion.Name = "chkEncloseTheInsertedTextInARegion"
        Me.chkEncloseTheInsertedTextInARegion.Size = New System.Drawing.Size(305, 20)
        Me.chkEncloseTheInsertedTextInARegion.TabIndex = 12
        Me.chkEncloseTheInsertedTextInARegion.Text = "&Enclose generated code between #Region / #End Region"
        '
        'chkGenerateComments
        '
        Me.chkGenerateComments.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chkGenerateComments.Checked = True
        Me.chkGenerateComments.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkGenerateComments.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkGenerateComments.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkGenerateComments.Location = New System.Drawing.Point(8, 458)
        Me.chkGenerateComments.Name = "chkGenerateComments"
        Me.chkGenerateComments.Size = New System.Drawing.Size(163, 19)
        Me.chkGenerateComments.TabIndex = 11
        Me.chkGenerateComments.Text = "Generate &XML comments"
        '
        'frameTitle
        '
        Me.frameTitle.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.frameTitle.BackColor = System.Drawing.SystemColors.Window
        Me.frameTitle.Controls.Add(Me.lblHint)
        Me.frameTitle.Controls.Add(Me.lblStatic)
        Me.frameTitle.Controls.Add(Me.lblExplanation)
        Me.frameTitle.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.frameTitle.Location = New System.Drawing.Point(-2, -9)
        Me.frameTitle.Name = "frameTitle"
        Me.frameTitle.Size = New System.Drawing.Size(672, 76)
        Me.frameTitle.TabIndex = 0
        Me.frameTitle.TabStop = False
        '
        'lblHint
        '
        Me.lblHint.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblHint.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblHint.Location = New System.Drawing.Point(41, 45)
        Me.lblHint.Name = "lblHint"
        Me.lblHint.Size = New System.Drawing.Size(617, 26)
        Me.lblHint.TabIndex = 2
        Me.lblHint.Text = "Select one of the active type's inherited base types in order to view the overrid" & _
            "able methods in each base type."
        '
        'lblStatic
        '
        Me.lblStatic.AutoSize = True
        Me.lblStatic.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblStatic.Location = New System.Drawing.Point(10, 45)
        Me.lblStatic.Name = "lblStatic"
        Me.lblStatic.Size = New System.Drawing.Size(33, 13)
        Me.lblStatic.TabIndex = 1
        Me.lblStatic.Text = "Hint:"
        '
        'lblExplanation
        '
        Me.lblExplanation.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblExplanation.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblExplanation.Location = New System.Drawing.Point(10, 16)
        Me.lblExplanation.Name = "lblExplanation"
        Me.lblExplanation.Size = New System.Drawing.Size(650, 26)
        Me.lblExplanation.TabIndex = 0
        Me.lblExplanation.Text = "This wizard will generate the code that is necessary to implement a member overri" & _
            "de for the active type. The code will be inserted into the active code window at" & _
            " an appropriate location."
        '
        'lblLabel2
        '
        Me.lblLabel2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblLabel2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLabel2.Location = New System.Drawing.Point(444, 407)
        Me.lblLabel2.Name = "lblLabel2"
        Me.lblLabel2.Size = New System.Drawing.Size(144, 15)
        Me.lblLabel2.TabIndex = 9
        Me.lblLabel2.Text = "For the current base type:"
        '
        'llbAllOn
        '
        Me.llbAllOn.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.llbAllOn.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.llbAllOn.Location = New System.Drawing.Point(580, 407)
        Me.llbAllOn.Name = "llbAllOn"
        Me.llbAllOn.Size = New System.Drawing.Size(37, 16)
        Me.llbAllOn.TabIndex = 13
        Me.llbAllOn.TabStop = True
        Me.llbAllOn.Text = "All On"
        '
        'llbAllOff
        '
        Me.llbAllOff.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.llbAllOff.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.llbAllOff.Location = New System.Drawing.Point(618, 407)
        Me.llbAllOff.Name = "llbAllOff"
        Me.llbAllOff.Size = New System.Drawing.Size(37, 16)
        Me.llbAllOff.TabIndex = 14
        Me.llbAllOff.TabStop = True
        Me.llbAllOff.Text = "All Off"
        '
        'lblLabel1
        '
        Me.lblLabel1.AutoSize = True
        Me.lblLabel1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLabel1.Location = New System.Drawing.Point(222, 94)
        Me.lblLabel1.Name = "lblLabel1"
        Me.lblLabel1.Size = New System.Drawing.Size(214, 13)
        Me.lblLabel1.TabIndex = 6
        Me.lblLabel1.Text = "&Overridable members in selected base type"
        '
        'lblLabel3
        '
        Me.lblLabel3.AutoSize = True
        Me.lblLabel3.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLabel3.Location = New System.Drawing.Point(9, 94)
        Me.lblLabel3.Name = "lblLabel3"
        Me.lblLabel3.Size = New System.Drawing.Size(60, 13)
        Me.lblLabel3.TabIndex = 4
        Me.lblLabel3.Text = "&Base types"
        '
        'lblLabel4
        '
        Me.lblLabel4.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblLabel4.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblLabel4.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLabel4.Location = New System.Drawing.Point(-3, 505)
        Me.lblLabel4.Name = "lblLabel4"
        Me.lblLabel4.Size = New System.Drawing.Size(678, 2)
        Me.lblLabel4.TabIndex = 13
        '
        'btnStandards
        '
        Me.btnStandards.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnStandards.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnStandards.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnStandards.Location = New System.Drawing.Point(78, 513)
        Me.btnStandards.Name = "btnStandards"
        Me.btnStandards.Size = New System.Drawing.Size(66, 23)
        Me.btnStandards.TabIndex = 15
        Me.btnStandards.Text = "&Standards"
        '
        'TypeMemberOverride
        '
        Me.AcceptButton = Me.btnInsert
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 14)
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(664, 542)
        Me.Controls.Add(Me.btnStandards)
        Me.Controls.Add(Me.lblLabel4)
        Me.Controls.Add(Me.lblLabel3)
        Me.Controls.Add(Me.lblLabel1)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.llbAllOff)
        Me.Controls.Add(Me.llbAllOn)
        Me.Controls.Add(Me.frameTitle)
        Me.Controls.Add(Me.chkEncloseTheInsertedTextInARegion)
        Me.Controls.Add(Me.chkGenerateComments)
        Me.Controls.Add(Me.chkUseFullName)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.btnHelp)
        Me.Controls.Add(Me.btnInsert)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.pnlPanel1)
        Me.Controls.Add(Me.lblLabel2)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "TypeMemberOverride"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Implement Member Override"
        Me.pnlPanel1.ResumeLayout(False)
        Me.frameTitle.ResumeLayout(False)
        Me.frameTitle.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

	End Sub

#End Region

    ''' <summary>
    ''' Stores the collaborators and checks that the active document offers a class as the insertion
    ''' point. Returns True only when that check passes and nothing throws.
    ''' </summary>
    Public Overloads Function Init( _
    ByVal DteObject As EnvDTE.DTE, _
    ByVal AddinObject As EnvDTE.AddIn, _
    ByVal AppSettingsObject_HKCU As CyvaTor.CAppSettings, _
    ByVal AppSettingsObject_HKLM As CyvaTor.CAppSettings, _
    ByVal oDBServer As DbServer, _
    ByVal oWorkspace As DAO.Workspace, _
    ByVal NSObject As AxCsNamingStandardsNet2K5.CNameBuilder, _
    ByVal iTimes As Integer) As Boolean

		' oCodeType starts as Nothing and is read as oCodeType.Kind after CheckInsertionPoint; if
		' it were still Nothing there, the resulting exception would be caught below and Init
		' would return False.
		Dim oCodeType As EnvDTE.CodeType = Nothing   ' current CodeType
		Dim oCodeNS As EnvDTE.CodeNamespace = Nothing
		' eAnswer starts False and becomes True only at the very end of the Try block, so every
		' early exit or exception reports failure to the caller.
		Dim eAnswer As Boolean = False

		' The Try block covers the field assignments, the help setup, the insertion check and the
		' message box, so any exception from these steps is reported rather than passed to the
		' caller.
		Try

			' store the parameters for later use
			m_iTimes = iTimes
			' These fields are assigned before any check, so they stay set even when Init returns
			' False.
			m_dteMain = DteObject
			m_addinMain = AddinObject
			m_oAppSettings_HKCU = AppSettingsObject_HKCU
			m_oAppSettings_HKLM = AppSettingsObject_HKLM
			m_oNS = NSObject
			m_oDBServer = oDBServer
			m_Workspace = oWorkspace

			' create a support object that can handle the html based help
			m_oSupp = New CyvaTor.CSuppGlobal
			' Help is set up before the insertion check, so it is already initialized when Init
			' fails.
			m_oSupp.InitHtmlHelp()

			' set the text doc object and check the insert point of the code
			' we need an active CODE document
			If Not Globals_Local.CheckInsertionPoint(m_dteMain.ActiveDocument, m_TextDoc, oCodeType, oCodeNS, True, True, False) Then
				' Exit Function skips the final Return, so the result is the function's own
				' default value, False, rather than eAnswer.
				Exit Function
			End If

			' Only a class is accepted. Any other kind shows a message and returns False, leaving
			' m_CodeType unset.
			Select Case oCodeType.Kind
				' Only the class element kind passes. Structures, interfaces, modules and every
				' other vsCMElement value go to Case Else.
				Case EnvDTE.vsCMElement.vsCMElementClass
					' OK - can always override a class
				Case Else
					' The message box is modal, so the user must close it before Init returns
					' False to the caller.
					MsgBox("Cannot insert the requested code here. Not a valid insertion location.", MsgBoxStyle.Exclamation, "CodeSMART")
					eAnswer = False
					Exit Function
			End Select

			' set the current code type
			m_CodeType = oCodeType

			' we're fine
			eAnswer = True

		Catch ex As Exception
			' The exception is reported here and not rethrown. The function then returns False,
			' with some fields possibly already assigned.
			Utils.ExceptionMessage("Exception while initializing the Member Override objects", ex)
		End Try

		' done
		Return eAnswer

	End Function

End Class
