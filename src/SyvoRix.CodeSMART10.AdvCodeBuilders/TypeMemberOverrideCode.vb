#Region "Imports directives"
Imports System.Reflection
Imports System.ComponentModel.Design
Imports EnvDTE
Imports EnvDTE80
Imports VSLangProj
Imports Microsoft.VisualBasic
Imports SyvoRix.CodeSMART10
Imports SyvoRix.CodeSMART10.Globals
Imports SyvoRix.CodeSMART10.Utility
Imports AxCsNamingStandardsNet10
Imports DraraRen
#End Region


Partial Class TypeMemberOverride
	Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

	'Do not modify this procedure's contents with the Code Editor. Use the Windows Form Designer.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(TypeMemberOverride))
           Me.pnlPanel1 = New System.Windows.Forms.Panel()
           Me.lst = New System.Windows.Forms.ListView()
           Me.ColumnHeader1 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
           Me.imageList = New System.Windows.Forms.ImageList(Me.components)
           Me.splitter1 = New System.Windows.Forms.Splitter()
           Me.tvw = New System.Windows.Forms.TreeView()
           Me.btnCancel = New System.Windows.Forms.Button()
           Me.btnInsert = New System.Windows.Forms.Button()
           Me.btnHelp = New System.Windows.Forms.Button()
           Me.Label1 = New System.Windows.Forms.Label()
           Me.chkUseFullName = New System.Windows.Forms.CheckBox()
           Me.Label8 = New System.Windows.Forms.Label()
           Me.chkEncloseTheInsertedTextInARegion = New System.Windows.Forms.CheckBox()
           Me.chkGenerateComments = New System.Windows.Forms.CheckBox()
           Me.frameTitle = New System.Windows.Forms.GroupBox()
           Me.lblHint = New System.Windows.Forms.Label()
           Me.lblStatic = New System.Windows.Forms.Label()
           Me.lblExplanation = New System.Windows.Forms.Label()
           Me.lblLabel2 = New System.Windows.Forms.Label()
           Me.llbAllOn = New System.Windows.Forms.LinkLabel()
           Me.llbAllOff = New System.Windows.Forms.LinkLabel()
           Me.lblLabel1 = New System.Windows.Forms.Label()
           Me.lblLabel3 = New System.Windows.Forms.Label()
           Me.lblLabel4 = New System.Windows.Forms.Label()
           Me.btnStandards = New System.Windows.Forms.Button()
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
           Me.lblHint.Text = "Select one of the active type's inherited base types in order to view the overrida" &
                             "ble methods in each base type."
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
           Me.lblExplanation.Text = "This wizard will generate the code that is necessary to implement a member overri" &
                                    "de for the active type. The code will be inserted into the active code window at" &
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
	''' Init must succeed before GenerateCode is called, because GenerateCode relies on m_CodeType,
	''' m_TextDoc, the DTE object and the settings objects set here. It returns True only when the
	''' active document's insertion point lies inside a class.
	''' </summary>
	Public Function Init(ByVal DteObject As DTE2, ByVal AddinObject As AddIn, ByVal AppSettingsObject_HKCU As CAppSettings, _
			ByVal AppSettingsObject_HKLM As CAppSettings, ByVal oDBServer As DbServer, ByVal oWorkspace As DAO.Workspace, _
			ByVal NSObject As AxCsNamingStandardsNet10.CNameBuilder, ByVal iTimes As Integer) As Boolean
		Dim ct As EnvDTE.CodeType = Nothing
		Dim cn As EnvDTE.CodeNamespace = Nothing
		Dim bValid As Boolean = False

		Try
			' These references are kept in fields so that GenerateCode, the button handlers and
			' OnClosing can use them after Init returns.
			m_iTimes = iTimes
			m_dteMain = DteObject
			m_addinMain = AddinObject
			m_oAppSettings_HKCU = AppSettingsObject_HKCU
			m_oAppSettings_HKLM = AppSettingsObject_HKLM
			m_oNS = NSObject
			m_oDBServer = oDBServer
			m_Workspace = oWorkspace

			'---------------------------------------------------------------------------
			m_oSupp = New DraraRen.CSuppGlobal()
			m_oSupp.InitHtmlHelp()

			'---------------------------------------------------------------------------
			'us the active code sense as the default
			If CheckInsertionPoint(m_dteMain.ActiveDocument, m_TextDoc, ct, cn, True, True, False) Then

				' Only a class code element is accepted. When CheckInsertionPoint returns False,
				' bValid stays False and this method shows no message of its own.
				Select Case ct.Kind
					Case vsCMElement.vsCMElementClass
						'valid

					Case Else
						MsgBox("Cannot insert the requested code here. Not a valid insertion location.", MsgBoxStyle.Exclamation, "CodeSMART")
						bValid = False
						' Anything but a class leaves m_CodeType unset and makes Init return
						' False.
						Exit Try
				End Select

				m_CodeType = ct
				bValid = True
			End If

		Catch ex As Exception
			' An exception leaves bValid as it was, so Init returns False unless the class was
			' already accepted.
			Globals.Utils.ExceptionMessage("Exception while initializing the Member Override objects", ex)

		End Try

		Return bValid
	End Function

	''' <summary>
	''' Builds the override list, shows the form modally, and after it closes saves the options and,
	''' only when Insert was pressed, inserts the generated code as one undoable edit.
	''' </summary>
	Public Sub GenerateCode(eeLanguageType As ELanguageType)
		Dim nSplit As Int32

		m_eLanguageType = eeLanguageType

		m_dteMain.StatusBar.Text = "Loading information..."
		' LoadInformation runs before the dialog is shown, so OverrideListCount is ready when the
		' Insert button is enabled below.
		m_GenCode = New CGenerateCode(m_CodeType, tvw, lst, m_oNS, m_eLanguageType)
		m_GenCode.UseFullName = Me.chkUseFullName.Checked
		m_GenCode.LoadInformation()

		'get the last setting for the slider
		m_dteMain.StatusBar.Text = "Ready"

		With m_oAppSettings_HKCU
			' The ratio is stored in thousandths as an integer, so the default "400" gives 0.4
			' of the panel width.
			Me.m_SplitterRatio = CType(CDbl(CInt(.GetSetting(S_REG_KEY, "SplitterRatio", "400"))) / 1000, Single)
			' The stored 0 or 1 becomes False or True; when nothing is stored, the defaults of
			' off, on and on apply.
			Me.chkUseFullName.Checked = CType(.GetSetting(S_REG_KEY, "UseFullName", 0), Boolean)
			Me.chkGenerateComments.Checked = CType(.GetSetting(S_REG_KEY, "GenerateComments", 1), Boolean)
			Me.chkEncloseTheInsertedTextInARegion.Checked = CType(.GetSetting(S_REG_KEY, "EncloseInRegion", 1), Boolean)
		End With

		' Stored values of 0 or below, or 1 or above, fall back to 0.4 so the tree never takes
		' the whole panel or vanishes.
		If Not (m_SplitterRatio > 0 And m_SplitterRatio < 1) Then
			m_SplitterRatio = 0.4
		End If

		'adjust on loading, not form loading: too early
		Me.tvw.Width = Me.pnlPanel1.Width * m_SplitterRatio
		' This must follow the width change above, because the list's left edge moves with the
		' tree width and the label sits 11 pixels inside it.
		Me.lblLabel1.Left = Me.lst.Left + 11

		'--------------------------------------------------------------------
		'Change case
		With Me.chkEncloseTheInsertedTextInARegion
			' The directive spelling follows the target language: #Region for Visual Basic,
			' lowercase #region for the other language.
			If m_eLanguageType = ELanguageType.eltVBasic Then
				.Text = "&Enclose generated code between #Region / #End Region"
			Else
				.Text = "&Enclose generated code between #region / #endregion"
			End If
		End With

		' With no overridable members there is nothing to insert.
		Me.btnInsert.Enabled = m_GenCode.OverrideListCount > 0

		Me.m_dteMain.StatusBar.Text = ""

		' ShowDialog blocks until the form closes, so everything below runs after the user has
		' pressed Insert or Cancel.
		Me.ShowDialog()

		With m_oAppSettings_HKCU
			' The splitter position is read after the dialog closes. For example, Left 259 on
			' a 648-wide panel gives about 0.4, which is saved as 400.
			Me.m_SplitterRatio = Me.splitter1.Left / Me.pnlPanel1.Width
			If Not (m_SplitterRatio > 0 And m_SplitterRatio < 1) Then
				m_SplitterRatio = 0.4
			End If

			' Assigning the Single to an Int32 rounds it, so a ratio of 0.4 becomes 400.
			nSplit = m_SplitterRatio * 1000

			' The splitter ratio is saved whether the dialog was accepted or cancelled.
			.SaveSetting(S_REG_KEY, "SplitterRatio", CStr(nSplit))
			If Me.m_bOK Then
				' only save them if you intend to insert the member override code
				.SaveSetting(S_REG_KEY, "UseFullName", IIf(Me.chkUseFullName.Checked, 1, 0))
				.SaveSetting(S_REG_KEY, "GenerateComments", IIf(Me.chkGenerateComments.Checked, 1, 0))
				.SaveSetting(S_REG_KEY, "EncloseInRegion", IIf(Me.chkEncloseTheInsertedTextInARegion.Checked, 1, 0))
			End If
		End With

		If m_bOK Then
			Try
				' The undo context makes the whole insertion one undo step. Finally closes it
				' even when the insert fails, and the Catch shows the error to the user.
				m_dteMain.UndoContext.Open("Implement member override for: " & m_CodeType.Name, False)

				Dim sCode As String = ""
				' The two check boxes decide whether the generated text gets a region wrapper and
				' XML comments.
				sCode = m_GenCode.GetCode(chkEncloseTheInsertedTextInARegion.Checked, chkGenerateComments.Checked)

				' nLine is taken before the insert, so the code goes in at the start of the
				' body's end line and that line moves below it.
				Dim tp As EnvDTE.EditPoint = m_CodeType.GetEndPoint(EnvDTE.vsCMPart.vsCMPartBody).CreateEditPoint
				Dim startPoint As EditPoint = Nothing
				Dim nLine As Int32 = tp.Line

				' startPoint is a separate point, so after Insert it sits at the end of the new
				' text while tp keeps marking the start.
				startPoint = tp.CreateEditPoint
				' Moving to column 1 puts the new code before whatever the body's end line holds,
				' instead of splitting that line.
				startPoint.StartOfLine()
				startPoint.Insert(sCode)

				' tp goes back to the first inserted line so that SmartFormat covers the range
				' from there to startPoint.
				tp.MoveToLineAndOffset(nLine, 1)
				' Formatting only the span from the first inserted line to startPoint leaves the
				' rest of the file untouched.
				tp.SmartFormat(startPoint)

				'now indent everything properly
				Dim tc As EnvDTE.TextSelection = m_TextDoc.Selection
				tc.MoveToLineAndOffset(nLine, 1, False)
				' Missing.Value fills the optional COM argument, and the caret line is scrolled to
				' the middle of the pane.
				tc.ActivePoint.TryToShow(EnvDTE.vsPaneShowHow.vsPaneShowCentered, System.Reflection.Missing.Value)

			Catch ex As Exception
				Globals.Utils.ExceptionMessage("Exception while inserting the member override code", ex)
			Finally
				' This closes the undo context opened above on both success and failure.
				m_dteMain.UndoContext.Close()

			End Try
		End If

	End Sub

	''' <summary>
	''' After the first call m_GenCode is Nothing, so calling it again does nothing.
	''' </summary>
	Public Sub Shutdown()
		' Clearing the reference after the generator's own Shutdown keeps it from being shut down
		' twice.
		If m_GenCode IsNot Nothing Then
			m_GenCode.Shutdown()
			m_GenCode = Nothing
		End If
	End Sub

	#Region "Form Events"
	''' <summary>
	''' Each cleanup step ignores its own errors so closing the form can never fail.
	''' </summary>
	Protected Overrides Sub OnClosing(ByVal e As System.ComponentModel.CancelEventArgs)
		If Not oTmrDelayedHint Is Nothing Then
			Try
				oTmrDelayedHint.Stop()
			Catch
			End Try
			oTmrDelayedHint = Nothing
		End If

		Try
			' The window position is saved before the restore helper is released.
			m_oFormRestore.SavePosition(Me)
		Catch
		End Try
		m_oFormRestore = Nothing

		Try
			' The base call raises the form's Closing event for any handlers.
			MyBase.OnClosing(e)
		Catch
		End Try
	End Sub


	#End Region

	#Region "Button Clicks"
	''' <summary>
	''' Setting m_bOK to False makes GenerateCode skip both the saving of the options and the code
	''' insertion.
	''' </summary>
	Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
		Close()
		m_bOK = False
	End Sub
	Private Sub btnInsert_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnInsert.Click
		' In a modal dialog, Close returns before ShowDialog does, so m_bOK is set in time for
		' GenerateCode to read it.
		Close()
		m_bOK = True
	End Sub

	#End Region


	''' <summary>
	''' The node is bold while any list item is checked. When iIndex is given, bChecked replaces
	''' that item's Checked value.
	''' </summary>
	Private Sub MarkNode(ByVal nodX As TreeNode, Optional ByVal iIndex As Integer = -1, Optional bChecked As Boolean = False)
		' Changes only the node's font; the list items' check states are read and never changed.
		Dim lsiThis As System.Windows.Forms.ListViewItem = Nothing
		Dim bFound As Boolean = False
		Dim nResults As Int32
		Dim i As Int32
		Dim nFontStyle As FontStyle
		Dim nMaxTries As Int32 = 0

		If Not nodX Is Nothing Then
			Try
				' If reading the count fails, nMaxTries stays 0 and the method returns at once.
				nMaxTries = Me.lst.Items.Count
			Catch
			End Try
			' With an empty list the node keeps its current font.
			If nMaxTries = 0 Then Exit Sub

			'----------------------------------------------------------------------------
			'look for nodes that are marked
			For i = 0 To nMaxTries - 1
				Try
					lsiThis = Nothing
					lsiThis = Me.lst.Items(i)
				Catch
				End Try

				If Not lsiThis Is Nothing Then
					' Example: with three items and only item 1 checked, a call with iIndex 1 and
					' bChecked False skips item 1's own state, finds items 0 and 2 unchecked, and
					' sets the node to regular.
					If iIndex <> -1 AndAlso lsiThis.Index = iIndex Then
						If bChecked Then
							bFound = True
						End If
					ElseIf lsiThis.Checked Then
						bFound = True
					End If

					If bFound Then
						Exit For
					End If
				End If
			Next i

			'--------------------------------------------------------------
			If bFound Then
				' Bold is added on top of the node's existing style instead of replacing it.
				nodX.NodeFont = New Font(nodX.NodeFont, nodX.NodeFont.Style Or FontStyle.Bold)
				' The text is set again after the font change so the node is measured with the
				' new font.
				nodX.Text = nodX.Text
			Else
				' Regular is zero, so this And clears every style, not just Bold.
				nodX.NodeFont = New Font(nodX.NodeFont, nodX.NodeFont.Style And FontStyle.Regular)
				nodX.Text = nodX.Text
			End If
		End If

	End Sub

End Class 'TypeMemberOverride
