Partial Class StronglyTypedCollection
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents lblLabel4 As System.Windows.Forms.Label
    Friend WithEvents cmbModifiers As System.Windows.Forms.ComboBox
    Friend WithEvents lblLabel3 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents lblCollectionclasssettings As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents chkOnValidate As System.Windows.Forms.CheckBox
    Friend WithEvents chkOnClear As System.Windows.Forms.CheckBox
    Friend WithEvents chkOnRemove As System.Windows.Forms.CheckBox
    Friend WithEvents chkOnInsert As System.Windows.Forms.CheckBox
    Friend WithEvents chkOnSet As System.Windows.Forms.CheckBox
    Friend WithEvents chkEncloseTheInsertedTextInARegion As System.Windows.Forms.CheckBox
    Friend WithEvents txtBaseName As System.Windows.Forms.TextBox
    Friend WithEvents chkSerializable As System.Windows.Forms.CheckBox
    Friend WithEvents chkGenerateComments As System.Windows.Forms.CheckBox
    Friend WithEvents cmdClose As System.Windows.Forms.Button
    Friend WithEvents cmdHelp As System.Windows.Forms.Button
    Friend WithEvents cmdInsert As System.Windows.Forms.Button
    Friend WithEvents chkImplementValidations As System.Windows.Forms.CheckBox
    Friend WithEvents chkNestedEnumerator As System.Windows.Forms.CheckBox
    Friend WithEvents txtCollectionName As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents cmbBaseClass As System.Windows.Forms.ComboBox
    Friend WithEvents frameTitle As System.Windows.Forms.GroupBox
    Friend WithEvents lblHint As System.Windows.Forms.Label
    Friend WithEvents lblStatic As System.Windows.Forms.Label
    Friend WithEvents lblExplanation As System.Windows.Forms.Label
    Friend WithEvents btnStandards As System.Windows.Forms.Button
    Friend WithEvents chkNewFile As System.Windows.Forms.CheckBox
    Friend WithEvents chkOnGet As System.Windows.Forms.CheckBox

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblLabel4 = New System.Windows.Forms.Label()
        Me.cmbModifiers = New System.Windows.Forms.ComboBox()
        Me.lblLabel3 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.lblCollectionclasssettings = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.chkOnValidate = New System.Windows.Forms.CheckBox()
        Me.chkOnClear = New System.Windows.Forms.CheckBox()
        Me.chkOnRemove = New System.Windows.Forms.CheckBox()
        Me.chkOnInsert = New System.Windows.Forms.CheckBox()
        Me.chkOnSet = New System.Windows.Forms.CheckBox()
        Me.chkEncloseTheInsertedTextInARegion = New System.Windows.Forms.CheckBox()
        Me.txtBaseName = New System.Windows.Forms.TextBox()
        Me.chkSerializable = New System.Windows.Forms.CheckBox()
        Me.chkGenerateComments = New System.Windows.Forms.CheckBox()
        Me.cmdClose = New System.Windows.Forms.Button()
        Me.cmdHelp = New System.Windows.Forms.Button()
        Me.cmdInsert = New System.Windows.Forms.Button()
        Me.chkImplementValidations = New System.Windows.Forms.CheckBox()
        Me.chkNestedEnumerator = New System.Windows.Forms.CheckBox()
        Me.txtCollectionName = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.cmbBaseClass = New System.Windows.Forms.ComboBox()
        Me.frameTitle = New System.Windows.Forms.GroupBox()
        Me.lblHint = New System.Windows.Forms.Label()
        Me.lblStatic = New System.Windows.Forms.Label()
        Me.lblExplanation = New System.Windows.Forms.Label()
        Me.chkOnGet = New System.Windows.Forms.CheckBox()
        Me.btnStandards = New System.Windows.Forms.Button()
        Me.chkNewFile = New System.Windows.Forms.CheckBox()
        Me.frameTitle.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblLabel4
        '
        Me.lblLabel4.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblLabel4.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblLabel4.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLabel4.Location = New System.Drawing.Point(0, 413)
        Me.lblLabel4.Name = "lblLabel4"
        Me.lblLabel4.Size = New System.Drawing.Size(590, 2)
        Me.lblLabel4.TabIndex = 27
        '
        'cmbModifiers
        '
        Me.cmbModifiers.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmbModifiers.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbModifiers.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbModifiers.Location = New System.Drawing.Point(142, 168)
        Me.cmbModifiers.Name = "cmbModifiers"
        Me.cmbModifiers.Size = New System.Drawing.Size(112, 21)
        Me.cmbModifiers.TabIndex = 11
        '
        'lblLabel3
        '
        Me.lblLabel3.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblLabel3.AutoSize = True
        Me.lblLabel3.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLabel3.Location = New System.Drawing.Point(10, 75)
        Me.lblLabel3.Name = "lblLabel3"
        Me.lblLabel3.Size = New System.Drawing.Size(191, 13)
        Me.lblLabel3.TabIndex = 4
        Me.lblLabel3.Text = "Collection class general settings:"
        '
        'Label8
        '
        Me.Label8.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.Location = New System.Drawing.Point(10, 351)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(136, 13)
        Me.Label8.TabIndex = 24
        Me.Label8.Text = "Code insertion options:"
        '
        'lblCollectionclasssettings
        '
        Me.lblCollectionclasssettings.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblCollectionclasssettings.AutoSize = True
        Me.lblCollectionclasssettings.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCollectionclasssettings.Location = New System.Drawing.Point(10, 231)
        Me.lblCollectionclasssettings.Name = "lblCollectionclasssettings"
        Me.lblCollectionclasssettings.Size = New System.Drawing.Size(137, 13)
        Me.lblCollectionclasssettings.TabIndex = 14
        Me.lblCollectionclasssettings.Text = "Collection class details:"
        '
        'Label2
        '
        Me.Label2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label2.AutoSize = True
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(10, 120)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(112, 13)
        Me.Label2.TabIndex = 7
        Me.Label2.Text = "C&ollection class name:"
        '
        'Label1
        '
        Me.Label1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(10, 96)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(109, 13)
        Me.Label1.TabIndex = 5
        Me.Label1.Text = "Co&llection item name:"
        '
        'Label3
        '
        Me.Label3.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label3.AutoSize = True
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        Me.Label3.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(10, 171)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(124, 13)
        Me.Label3.TabIndex = 10
        Me.Label3.Text = "Collec&tion class modifier:"
        '
        'chkOnValidate
        '
        Me.chkOnValidate.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chkOnValidate.Enabled = False
        Me.chkOnValidate.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkOnValidate.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkOnValidate.Location = New System.Drawing.Point(327, 296)
        Me.chkOnValidate.Name = "chkOnValidate"
        Me.chkOnValidate.Size = New System.Drawing.Size(79, 16)
        Me.chkOnValidate.TabIndex = 21
        Me.chkOnValidate.Text = "OnValidate"
        '
        'chkOnClear
        '
        Me.chkOnClear.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chkOnClear.Enabled = False
        Me.chkOnClear.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkOnClear.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkOnClear.Location = New System.Drawing.Point(257, 296)
        Me.chkOnClear.Name = "chkOnClear"
        Me.chkOnClear.Size = New System.Drawing.Size(72, 16)
        Me.chkOnClear.TabIndex = 20
        Me.chkOnClear.Text = "OnClear"
        '
        'chkOnRemove
        '
        Me.chkOnRemove.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chkOnRemove.Enabled = False
        Me.chkOnRemove.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkOnRemove.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkOnRemove.Location = New System.Drawing.Point(170, 296)
        Me.chkOnRemove.Name = "chkOnRemove"
        Me.chkOnRemove.Size = New System.Drawing.Size(84, 16)
        Me.chkOnRemove.TabIndex = 19
        Me.chkOnRemove.Text = "OnRemove"
        '
        'chkOnInsert
        '
        Me.chkOnInsert.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chkOnInsert.Enabled = False
        Me.chkOnInsert.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkOnInsert.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkOnInsert.Location = New System.Drawing.Point(97, 296)
        Me.chkOnInsert.Name = "chkOnInsert"
        Me.chkOnInsert.Size = New System.Drawing.Size(72, 16)
        Me.chkOnInsert.TabIndex = 18
        Me.chkOnInsert.Text = "OnInsert"
        '
        'chkOnSet
        '
        Me.chkOnSet.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chkOnSet.Enabled = False
        Me.chkOnSet.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkOnSet.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkOnSet.Location = New System.Drawing.Point(34, 296)
        Me.chkOnSet.Name = "chkOnSet"
        Me.chkOnSet.Size = New System.Drawing.Size(55, 16)
        Me.chkOnSet.TabIndex = 17
        Me.chkOnSet.Text = "OnSet"
        '
        'chkEncloseTheInsertedTextInARegion
        '
        Me.chkEncloseTheInsertedTextInARegion.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chkEncloseTheInsertedTextInARegion.Checked = True
        Me.chkEncloseTheInsertedTextInARegion.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkEncloseTheInsertedTextInARegion.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkEncloseTheInsertedTextInARegion.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkEncloseTheInsertedTextInARegion.Location = New System.Drawing.Point(12, 393)
        Me.chkEncloseTheInsertedTextInARegion.Name = "chkEncloseTheInsertedTextInARegion"
        Me.chkEncloseTheInsertedTextInARegion.Size = New System.Drawing.Size(356, 14)
        Me.chkEncloseTheInsertedTextInARegion.TabIndex = 26
        Me.chkEncloseTheInsertedTextInARegion.Text = "&Enclose generated code between #Region / #End Region"
        '
        'txtBaseName
        '
        Me.txtBaseName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtBaseName.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtBaseName.Location = New System.Drawing.Point(142, 93)
        Me.txtBaseName.Name = "txtBaseName"
        Me.txtBaseName.Size = New System.Drawing.Size(323, 21)
        Me.txtBaseName.TabIndex = 6
        '
        'chkSerializable
        '
        Me.chkSerializable.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chkSerializable.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkSerializable.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkSerializable.Location = New System.Drawing.Point(12, 316)
        Me.chkSerializable.Name = "chkSerializable"
        Me.chkSerializable.Size = New System.Drawing.Size(360, 24)
        Me.chkSerializable.TabIndex = 23
        Me.chkSerializable.Text = "&Mark as 'serializable'"
        '
        'chkGenerateComments
        '
        Me.chkGenerateComments.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chkGenerateComments.Checked = True
        Me.chkGenerateComments.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkGenerateComments.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkGenerateComments.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkGenerateComments.Location = New System.Drawing.Point(12, 372)
        Me.chkGenerateComments.Name = "chkGenerateComments"
        Me.chkGenerateComments.Size = New System.Drawing.Size(353, 14)
        Me.chkGenerateComments.TabIndex = 25
        Me.chkGenerateComments.Text = "Generate &XML comments"
        '
        'cmdClose
        '
        Me.cmdClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdClose.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdClose.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdClose.Location = New System.Drawing.Point(400, 420)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.Size = New System.Drawing.Size(66, 23)
        Me.cmdClose.TabIndex = 31
        Me.cmdClose.Text = "&Cancel"
        '
        'cmdHelp
        '
        Me.cmdHelp.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdHelp.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdHelp.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdHelp.Location = New System.Drawing.Point(6, 420)
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.Size = New System.Drawing.Size(66, 23)
        Me.cmdHelp.TabIndex = 28
        Me.cmdHelp.Text = "&Help"
        '
        'cmdInsert
        '
        Me.cmdInsert.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdInsert.Enabled = False
        Me.cmdInsert.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdInsert.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdInsert.Location = New System.Drawing.Point(328, 420)
        Me.cmdInsert.Name = "cmdInsert"
        Me.cmdInsert.Size = New System.Drawing.Size(66, 23)
        Me.cmdInsert.TabIndex = 30
        Me.cmdInsert.Text = "&Insert >>"
        '
        'chkImplementValidations
        '
        Me.chkImplementValidations.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chkImplementValidations.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkImplementValidations.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkImplementValidations.Location = New System.Drawing.Point(12, 271)
        Me.chkImplementValidations.Name = "chkImplementValidations"
        Me.chkImplementValidations.Size = New System.Drawing.Size(322, 25)
        Me.chkImplementValidations.TabIndex = 16
        Me.chkImplementValidations.Text = "O&verride the following base class methods:"
        '
        'chkNestedEnumerator
        '
        Me.chkNestedEnumerator.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chkNestedEnumerator.Checked = True
        Me.chkNestedEnumerator.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkNestedEnumerator.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkNestedEnumerator.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkNestedEnumerator.Location = New System.Drawing.Point(12, 249)
        Me.chkNestedEnumerator.Name = "chkNestedEnumerator"
        Me.chkNestedEnumerator.Size = New System.Drawing.Size(400, 23)
        Me.chkNestedEnumerator.TabIndex = 15
        Me.chkNestedEnumerator.Text = "The e&numerator class should be nested into the main collection class"
        '
        'txtCollectionName
        '
        Me.txtCollectionName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtCollectionName.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtCollectionName.Location = New System.Drawing.Point(142, 117)
        Me.txtCollectionName.Name = "txtCollectionName"
        Me.txtCollectionName.Size = New System.Drawing.Size(323, 21)
        Me.txtCollectionName.TabIndex = 8
        '
        'Label4
        '
        Me.Label4.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label4.AutoSize = True
        Me.Label4.BackColor = System.Drawing.Color.Transparent
        Me.Label4.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(10, 195)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(109, 13)
        Me.Label4.TabIndex = 12
        Me.Label4.Text = "Collection &base class:"
        '
        'cmbBaseClass
        '
        Me.cmbBaseClass.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbBaseClass.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbBaseClass.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbBaseClass.Location = New System.Drawing.Point(142, 192)
        Me.cmbBaseClass.Name = "cmbBaseClass"
        Me.cmbBaseClass.Size = New System.Drawing.Size(323, 21)
        Me.cmbBaseClass.TabIndex = 13
        '
        'frameTitle
        '
        Me.frameTitle.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.frameTitle.BackColor = System.Drawing.SystemColors.Window
        Me.frameTitle.Controls.Add(Me.lblHint)
        Me.frameTitle.Controls.Add(Me.lblStatic)
        Me.frameTitle.Controls.Add(Me.lblExplanation)
        Me.frameTitle.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.frameTitle.Location = New System.Drawing.Point(-2, -7)
        Me.frameTitle.Name = "frameTitle"
        Me.frameTitle.Size = New System.Drawing.Size(484, 74)
        Me.frameTitle.TabIndex = 0
        Me.frameTitle.TabStop = False
        '
        'lblHint
        '
        Me.lblHint.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblHint.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblHint.Location = New System.Drawing.Point(41, 42)
        Me.lblHint.Name = "lblHint"
        Me.lblHint.Size = New System.Drawing.Size(430, 27)
        Me.lblHint.TabIndex = 3
        Me.lblHint.Text = "Enter here the name of the new collection item (the item's existence is not requi" & _
            "red at this point)."
        '
        'lblStatic
        '
        Me.lblStatic.AutoSize = True
        Me.lblStatic.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblStatic.Location = New System.Drawing.Point(10, 42)
        Me.lblStatic.Name = "lblStatic"
        Me.lblStatic.Size = New System.Drawing.Size(33, 13)
        Me.lblStatic.TabIndex = 2
        Me.lblStatic.Text = "Hint:"
        '
        'lblExplanation
        '
        Me.lblExplanation.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblExplanation.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblExplanation.Location = New System.Drawing.Point(10, 13)
        Me.lblExplanation.Name = "lblExplanation"
        Me.lblExplanation.Size = New System.Drawing.Size(459, 27)
        Me.lblExplanation.TabIndex = 1
        Me.lblExplanation.Text = "This wizard will generate the code that is necessary to implement a custom strong" & _
            "ly-typed collection class (collection or dictionary based)."
        '
        'chkOnGet
        '
        Me.chkOnGet.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chkOnGet.Enabled = False
        Me.chkOnGet.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkOnGet.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkOnGet.Location = New System.Drawing.Point(412, 296)
        Me.chkOnGet.Name = "chkOnGet"
        Me.chkOnGet.Size = New System.Drawing.Size(73, 16)
        Me.chkOnGet.TabIndex = 22
        Me.chkOnGet.Text = "OnGet"
        '
        'btnStandards
        '
        Me.btnStandards.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnStandards.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnStandards.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnStandards.Location = New System.Drawing.Point(78, 420)
        Me.btnStandards.Name = "btnStandards"
        Me.btnStandards.Size = New System.Drawing.Size(66, 23)
        Me.btnStandards.TabIndex = 29
        Me.btnStandards.Text = "&Standards"
        '
        'chkNewFile
        '
        Me.chkNewFile.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chkNewFile.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkNewFile.Location = New System.Drawing.Point(142, 138)
        Me.chkNewFile.Name = "chkNewFile"
        Me.chkNewFile.Size = New System.Drawing.Size(448, 21)
        Me.chkNewFile.TabIndex = 9
        Me.chkNewFile.Text = "C&reate a new class file for the generated code"
        Me.chkNewFile.UseVisualStyleBackColor = True
        '
        'StronglyTypedCollection
        '
        Me.AcceptButton = Me.cmdInsert
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 14)
        Me.CancelButton = Me.cmdClose
        Me.ClientSize = New System.Drawing.Size(472, 449)
        Me.Controls.Add(Me.chkNewFile)
        Me.Controls.Add(Me.btnStandards)
        Me.Controls.Add(Me.chkOnGet)
        Me.Controls.Add(Me.frameTitle)
        Me.Controls.Add(Me.cmbModifiers)
        Me.Controls.Add(Me.cmbBaseClass)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.lblLabel3)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.lblCollectionclasssettings)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.lblLabel4)
        Me.Controls.Add(Me.chkOnValidate)
        Me.Controls.Add(Me.chkOnClear)
        Me.Controls.Add(Me.chkOnRemove)
        Me.Controls.Add(Me.chkOnInsert)
        Me.Controls.Add(Me.chkOnSet)
        Me.Controls.Add(Me.chkEncloseTheInsertedTextInARegion)
        Me.Controls.Add(Me.txtBaseName)
        Me.Controls.Add(Me.chkSerializable)
        Me.Controls.Add(Me.chkGenerateComments)
        Me.Controls.Add(Me.cmdClose)
        Me.Controls.Add(Me.cmdHelp)
        Me.Controls.Add(Me.cmdInsert)
        Me.Controls.Add(Me.chkImplementValidations)
        Me.Controls.Add(Me.chkNestedEnumerator)
        Me.Controls.Add(Me.txtCollectionName)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "StronglyTypedCollection"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Insert Strongly Typed Collection Class"
        Me.frameTitle.ResumeLayout(False)
        Me.frameTitle.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
