#Region "Imports"
Option Explicit On
Option Strict On

Imports EnvDTE
Imports SolvaRen
Imports AxCsNamingStandardsNet2K3
Imports SyvoRix.CodeSMART2008_2K3.Globals

#End Region

Partial Friend Class TypeMemberOverride
   Inherits System.Windows.Forms.Form

   ' DAO instances

   'NOTE: The following procedure is required by the Windows Form Designer
   'It can be modified using the Windows Form Designer.  
   'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(TypeMemberOverride))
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
        Me.pnlPanel1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.pnlPanel1.Controls.AddRange(New System.Windows.Forms.Control() {Me.lst, Me.splitter1, Me.tvw})
        Me.pnlPanel1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.pnlPanel1.Location = New System.Drawing.Point(8, 119)
        Me.pnlPanel1.Name = "pnlPanel1"
        Me.pnlPanel1.Size = New System.Drawing.Size(648, 312)
        Me.pnlPanel1.TabIndex = 5
        '
        'lst
        '
        Me.lst.CheckBoxes = True
        Me.lst.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1})
        Me.lst.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lst.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.lst.Location = New System.Drawing.Point(208, 0)
        Me.lst.Name = "lst"
        Me.lst.Size = New System.Drawing.Size(440, 312)
        Me.lst.SmallImageList = Me.imageList
        Me.lst.TabIndex = 7
        Me.lst.View = System.Windows.Forms.View.Details
        '
        'imageList
        '
        Me.imageList.ColorDepth = System.Windows.Forms.ColorDepth.Depth8Bit
        Me.imageList.ImageSize = New System.Drawing.Size(16, 16)
        Me.imageList.ImageStream = CType(resources.GetObject("imageList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imageList.TransparentColor = System.Drawing.Color.Transparent
        '
        'splitter1
        '
        Me.splitter1.Location = New System.Drawing.Point(206, 0)
        Me.splitter1.Name = "splitter1"
        Me.splitter1.Size = New System.Drawing.Size(2, 312)
        Me.splitter1.TabIndex = 8
        Me.splitter1.TabStop = False
        '
        'tvw
        '
        Me.tvw.Dock = System.Windows.Forms.DockStyle.Left
        Me.tvw.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tvw.ImageList = Me.imageList
        Me.tvw.Name = "tvw"
        Me.tvw.ShowPlusMinus = False
        Me.tvw.ShowRootLines = False
        Me.tvw.Size = New System.Drawing.Size(206, 312)
        Me.tvw.TabIndex = 5
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnCancel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnCancel.Location = New System.Drawing.Point(592, 552)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(66, 24)
        Me.btnCancel.TabIndex = 17
        Me.btnCancel.Text = "&Cancel"
        '
        'btnInsert
        '
        Me.btnInsert.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnInsert.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnInsert.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnInsert.Location = New System.Drawing.Point(521, 552)
        Me.btnInsert.Name = "btnInsert"
        Me.btnInsert.Size = New System.Drawing.Size(66, 24)
        Me.btnInsert.TabIndex = 16
        Me.btnInsert.Text = "&Insert >>"
        '
        'btnHelp
        '
        Me.btnHelp.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnHelp.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnHelp.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnHelp.Location = New System.Drawing.Point(6, 552)
        Me.btnHelp.Name = "btnHelp"
        Me.btnHelp.Size = New System.Drawing.Size(66, 24)
        Me.btnHelp.TabIndex = 14
        Me.btnHelp.Text = "&Help"
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(9, 79)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(192, 21)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "Members to override:"
        '
        'chkUseFullName
        '
        Me.chkUseFullName.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chkUseFullName.Checked = True
        Me.chkUseFullName.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkUseFullName.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkUseFullName.Location = New System.Drawing.Point(8, 437)
        Me.chkUseFullName.Name = "chkUseFullName"
        Me.chkUseFullName.Size = New System.Drawing.Size(228, 20)
        Me.chkUseFullName.TabIndex = 8
        Me.chkUseFullName.Text = "&Use fully qualified names for base types"
        '
        'Label8
        '
        Me.Label8.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.Location = New System.Drawing.Point(8, 473)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(136, 14)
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
        Me.chkEncloseTheInsertedTextInARegion.Location = New System.Drawing.Point(8, 516)
        Me.chkEncloseTheInsertedTextInARegion.Name = "chkEncloseTheInsertedTextInARegion"
        Me.chkEncloseTheInsertedTextInARegion.Size = New System.Drawing.Size(305, 21)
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
        Me.chkGenerateComments.Location = New System.Drawing.Point(8, 493)
        Me.chkGenerateComments.Name = "chkGenerateComments"
        Me.chkGenerateComments.Size = New System.Drawing.Size(163, 21)
        Me.chkGenerateComments.TabIndex = 11
        Me.chkGenerateComments.Text = "Generate &XML comments"
        '
        'frameTitle
        '
        Me.frameTitle.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.frameTitle.BackColor = System.Drawing.SystemColors.Window
        Me.frameTitle.Controls.AddRange(New System.Windows.Forms.Control() {Me.lblHint, Me.lblStatic, Me.lblExplanation})
        Me.frameTitle.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.frameTitle.Location = New System.Drawing.Point(-2, -10)
        Me.frameTitle.Name = "frameTitle"
        Me.frameTitle.Size = New System.Drawing.Size(672, 82)
        Me.frameTitle.TabIndex = 0
        Me.frameTitle.TabStop = False
        '
        'lblHint
        '
        Me.lblHint.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblHint.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblHint.Location = New System.Drawing.Point(41, 49)
        Me.lblHint.Name = "lblHint"
        Me.lblHint.Size = New System.Drawing.Size(617, 27)
        Me.lblHint.TabIndex = 2
        Me.lblHint.Text = "Select one of the active type's inherited base types in order to view the overrid" & _
        "able methods in each base type."
        '
        'lblStatic
        '
        Me.lblStatic.AutoSize = True
        Me.lblStatic.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblStatic.Location = New System.Drawing.Point(10, 49)
        Me.lblStatic.Name = "lblStatic"
        Me.lblStatic.Size = New System.Drawing.Size(32, 14)
        Me.lblStatic.TabIndex = 1
        Me.lblStatic.Text = "Hint:"
        '
        'lblExplanation
        '
        Me.lblExplanation.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblExplanation.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblExplanation.Location = New System.Drawing.Point(10, 17)
        Me.lblExplanation.Name = "lblExplanation"
        Me.lblExplanation.Size = New System.Drawing.Size(650, 28)
        Me.lblExplanation.TabIndex = 0
        Me.lblExplanation.Text = "This wizard will generate the code that is necessary to implement a member overri" & _
        "de for the active type. The code will be inserted into the active code window at" & _
        " an appropriate location."
        '
        'lblLabel2
        '
        Me.lblLabel2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblLabel2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLabel2.Location = New System.Drawing.Point(444, 438)
        Me.lblLabel2.Name = "lblLabel2"
        Me.lblLabel2.Size = New System.Drawing.Size(144, 16)
        Me.lblLabel2.TabIndex = 9
        Me.lblLabel2.Text = "For the current base type:"
        '
        'llbAllOn
        '
        Me.llbAllOn.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.llbAllOn.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.llbAllOn.Location = New System.Drawing.Point(580, 438)
        Me.llbAllOn.Name = "llbAllOn"
        Me.llbAllOn.Size = New System.Drawing.Size(37, 18)
        Me.llbAllOn.TabIndex = 13
        Me.llbAllOn.TabStop = True
        Me.llbAllOn.Text = "All On"
        '
        'llbAllOff
        '
        Me.llbAllOff.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.llbAllOff.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.llbAllOff.Location = New System.Drawing.Point(618, 438)
        Me.llbAllOff.Name = "llbAllOff"
        Me.llbAllOff.Size = New System.Drawing.Size(37, 18)
        Me.llbAllOff.TabIndex = 14
        Me.llbAllOff.TabStop = True
        Me.llbAllOff.Text = "All Off"
        '
        'lblLabel1
        '
        Me.lblLabel1.AutoSize = True
        Me.lblLabel1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLabel1.Location = New System.Drawing.Point(222, 101)
        Me.lblLabel1.Name = "lblLabel1"
        Me.lblLabel1.Size = New System.Drawing.Size(220, 14)
        Me.lblLabel1.TabIndex = 6
        Me.lblLabel1.Text = "&Overridable members in selected base type"
        '
        'lblLabel3
        '
        Me.lblLabel3.AutoSize = True
        Me.lblLabel3.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLabel3.Location = New System.Drawing.Point(9, 101)
        Me.lblLabel3.Name = "lblLabel3"
        Me.lblLabel3.Size = New System.Drawing.Size(58, 14)
        Me.lblLabel3.TabIndex = 4
        Me.lblLabel3.Text = "&Base types"
        '
        'lblLabel4
        '
        Me.lblLabel4.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblLabel4.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblLabel4.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLabel4.Location = New System.Drawing.Point(-3, 543)
        Me.lblLabel4.Name = "lblLabel4"
        Me.lblLabel4.Size = New System.Drawing.Size(678, 2)
        Me.lblLabel4.TabIndex = 13
        '
        'btnStandards
        '
        Me.btnStandards.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnStandards.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnStandards.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnStandards.Location = New System.Drawing.Point(77, 552)
        Me.btnStandards.Name = "btnStandards"
        Me.btnStandards.Size = New System.Drawing.Size(66, 24)
        Me.btnStandards.TabIndex = 15
        Me.btnStandards.Text = "&Standards"
        '
        'TypeMemberOverride
        '
        Me.AcceptButton = Me.btnInsert
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 14)
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(664, 583)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.btnStandards, Me.lblLabel4, Me.lblLabel3, Me.lblLabel1, Me.Label8, Me.llbAllOff, Me.llbAllOn, Me.frameTitle, Me.chkEncloseTheInsertedTextInARegion, Me.chkGenerateComments, Me.chkUseFullName, Me.Label1, Me.btnHelp, Me.btnInsert, Me.btnCancel, Me.pnlPanel1, Me.lblLabel2})
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "TypeMemberOverride"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Implement Member Override"
        Me.pnlPanel1.ResumeLayout(False)
        Me.frameTitle.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

#Region "Init"
   '
   '--- Init ------------------------------------------------------------------------------------------
   '   Init any variables needed
   '   Returns:
   '      True if success, False if failure
   '---------------------------------------------------------------------------------------------------
   '
   Public Function Init( _
         ByVal DteObject As DTE, _
         ByVal AddinObject As AddIn, _
         ByVal AppSettingsObject_HKCU As CAppSettings, _
         ByVal AppSettingsObject_HKLM As CAppSettings, _
         ByVal NSObject As CNameBuilder, _
         ByVal oDBPers As DAO.Database, _
         ByVal oDBTeam As DAO.Database, _
         ByVal oWorkspace As DAO.Workspace, _
         ByVal iTimes As Integer) As Boolean

      ' Both locals start as Nothing and are handed to CheckInsertionPoint along with the text
      ' document field. After a True result, oCodeType.Kind is read, so that call must have filled
      ' oCodeType; if it were still Nothing, the read would throw and be caught below.
      Dim oCodeNamespace As CodeNamespace = Nothing
      Dim oCodeType As CodeType = Nothing

      ' Returns True if success, False if failure
      Dim retval As Boolean = False

      ' The fields are assigned before any check. Even a False result from the insertion check
      ' therefore leaves the passed objects stored on the form.
      Try
         ' Set module vars
         m_iTimes = iTimes
         ' m_dteMain must be set before the insertion check, which reads its ActiveDocument. It is
         ' used again later when the form state object is built.
         m_dteMain = DteObject
         m_addinMain = AddinObject
         ' Only the HKCU settings object is passed on in this method, to FormRestore for the saved
         ' window position. The HKLM object is only stored.
         m_oAppSettings_HKCU = AppSettingsObject_HKCU
         m_oAppSettings_HKLM = AppSettingsObject_HKLM
         m_oNS = NSObject

         ' Assign DAO instance
         m_DBPers = oDBPers
         ' The DAO database and workspace objects are kept exactly as given. Nothing in this
         ' method opens, reads or checks them.
         m_DBTeam = oDBTeam
         m_Workspace = oWorkspace

         ' Initialize support module
         m_oSupp = New CSuppGlobal
         ' Help is initialised before the insertion check, so it has already run even when Init
         ' returns False.
         m_oSupp.InitHtmlHelp()

         ' Check valid insertion point
         If CheckInsertionPoint(m_dteMain.ActiveDocument, _
                                m_TextDoc, _
                                oCodeType, _
                                oCodeNamespace, _
                                True, _
                                True, _
                                False) Then
            ' Verify the type of the code element
            Select Case oCodeType.Kind
               ' Only classes are accepted. Structures, interfaces, modules and every other
               ' element kind are rejected here.
               Case vsCMElement.vsCMElementClass
                  ' Exit Select leads on to storing the type. This is the only path that sets
                  ' m_CodeType, so m_CodeType holds a class or stays Nothing.
                  Exit Select

               ' The same message is shown for every non-class kind, so the user cannot tell from
               ' it which kind was found.
               Case Else
                  ' Unlike a failed CheckInsertionPoint, this path explains the refusal to the
                  ' user before returning False. MsgBox blocks until the user dismisses it, so the
                  ' return happens only after that.
                  MsgBox("Cannot insert the requested code here. Not a valid insertion location.", MsgBoxStyle.Exclamation, "CodeSMART")
                  ' This return skips the FormRestore setup and the position restore, so
                  ' m_oFormRestore stays Nothing after a rejected type.
                  Return False
            End Select

            ' Assign code element
            m_CodeType = oCodeType

            ' Init the form state object
            m_oFormRestore = New SyvoRix.CodeSMART2008_2K3.Globals.FormRestore(m_oAppSettings_HKCU, m_dteMain)

            ' Get position from the registry
            m_oFormRestore.GetPosition(Me)

            ' Success
            retval = True
         End If

      Catch exc As Exception
         ' Any exception is shown to the user and swallowed. retval keeps its last value, and
         ' fields set before the failure are left as they are.
         Utils.ExceptionMessage("Exception while initializing the Member Override objects", exc)
      End Try

      ' True only when CheckInsertionPoint accepted the active document and the element is a
      ' class. When CheckInsertionPoint fails, False comes back without a message from this
      ' method.
      Return retval
   End Function
#End Region


End Class
