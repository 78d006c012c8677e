Partial Friend Class StronglyTypedCollection
	Inherits System.Windows.Forms.Form

	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.lblLabel4 = New System.Windows.Forms.Label
        Me.cmbModifiers = New System.Windows.Forms.ComboBox
        Me.lblLabel3 = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.lblCollectionclasssettings = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.chkOnValidate = New System.Windows.Forms.CheckBox
        Me.chkOnClear = New System.Windows.Forms.CheckBox
        Me.chkOnRemove = New System.Windows.Forms.CheckBox
        Me.chkOnInsert = New System.Windows.Forms.CheckBox
        Me.chkOnSet = New System.Windows.Forms.CheckBox
        Me.chkEncloseTheInsertedTextInARegion = New System.Windows.Forms.CheckBox
        Me.txtBaseName = New System.Windows.Forms.TextBox
        Me.chkSerializable = New System.Windows.Forms.CheckBox
        Me.chkGenerateComments = New System.Windows.Forms.CheckBox
        Me.cmdClose = New System.Windows.Forms.Button
        Me.cmdHelp = New System.Windows.Forms.Button
        Me.cmdInsert = New System.Windows.Forms.Button
        Me.chkImplementValidations = New System.Windows.Forms.CheckBox
        Me.chkNestedEnumerator = New System.Windows.Forms.CheckBox
        Me.txtCollectionName = New System.Windows.Forms.TextBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.cmbBaseClass = New System.Windows.Forms.ComboBox
        Me.frameTitle = New System.Windows.Forms.GroupBox
        Me.lblHint = New System.Windows.Forms.Label
        Me.lblStatic = New System.Windows.Forms.Label
        Me.lblExplanation = New System.Windows.Forms.Label
        Me.chkOnGet = New System.Windows.Forms.CheckBox
        Me.btnStandards = New System.Windows.Forms.Button
        Me.chkNewFile = New System.Windows.Forms.CheckBox
        Me.frameTitle.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblLabel4
        '
        Me.lblLabel4.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblLabel4.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblLabel4.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLabel4.Location = New System.Drawing.Point(0, 466)
        Me.lblLabel4.Name = "lblLabel4"
        Me.lblLabel4.Size = New System.Drawing.Size(590, 2)
        Me.lblLabel4.TabIndex = 27
        '
        'cmbModifiers
        '
        Me.cmbModifiers.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmbModifiers.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbModifiers.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbModifiers.Location = New System.Drawing.Point(142, 180)
        Me.cmbModifiers.Name = "cmbModifiers"
        Me.cmbModifiers.Size = New System.Drawing.Size(112, 21)
        Me.cmbModifiers.TabIndex = 11
        '
        'lblLabel3
        '
        Me.lblLabel3.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblLabel3.AutoSize = True
        Me.lblLabel3.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLabel3.Location = New System.Drawing.Point(10, 80)
        Me.lblLabel3.Name = "lblLabel3"
        Me.lblLabel3.Size = New System.Drawing.Size(191, 14)
        Me.lblLabel3.TabIndex = 4
        Me.lblLabel3.Text = "Collection class general settings:"
        '
        'Label8
        '
        Me.Label8.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.Location = New System.Drawing.Point(10, 393)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(136, 14)
        Me.Label8.TabIndex = 24
        Me.Label8.Text = "Code insertion options:"
        '
        'lblCollectionclasssettings
        '
        Me.lblCollectionclasssettings.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblCollectionclasssettings.AutoSize = True
        Me.lblCollectionclasssettings.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCollectionclasssettings.Location = New System.Drawing.Point(10, 254)
        Me.lblCollectionclasssettings.Name = "lblCollectionclasssettings"
        Me.lblCollectionclasssettings.Size = New System.Drawing.Size(137, 14)
        Me.lblCollectionclasssettings.TabIndex = 14
        Me.lblCollectionclasssettings.Text = "Collection class details:"
        '
        'Label2
        '
        Me.Label2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label2.AutoSize = True
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(10, 132)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(115, 14)
        Me.Label2.TabIndex = 7
        Me.Label2.Text = "C&ollection class name:"
        '
        'Label1
        '
        Me.Label1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(10, 104)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(113, 14)
        Me.Label1.TabIndex = 5
        Me.Label1.Text = "Co&llection item name:"
        '
        'Label3
        '
        Me.Label3.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label3.AutoSize = True
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        Me.Label3.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(10, 184)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(128, 14)
        Me.Label3.TabIndex = 10
        Me.Label3.Text = "Collec&tion class modifier:"
        '
        'chkOnValidate
        '
        Me.chkOnValidate.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chkOnValidate.Enabled = False
        Me.chkOnValidate.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkOnValidate.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkOnValidate.Location = New System.Drawing.Point(327, 328)
        Me.chkOnValidate.Name = "chkOnValidate"
        Me.chkOnValidate.Size = New System.Drawing.Size(79, 19)
        Me.chkOnValidate.TabIndex = 21
        Me.chkOnValidate.Text = "OnValidate"
        '
        'chkOnClear
        '
        Me.chkOnClear.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chkOnClear.Enabled = False
        Me.chkOnClear.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkOnClear.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkOnClear.Location = New System.Drawing.Point(257, 328)
        Me.chkOnClear.Name = "chkOnClear"
        Me.chkOnClear.Size = New System.Drawing.Size(72, 19)
        Me.chkOnClear.TabIndex = 20
        Me.chkOnClear.Text = "OnClear"
        '
        'chkOnRemove
        '
        Me.chkOnRemove.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chkOnRemove.Enabled = False
        Me.chkOnRemove.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkOnRemove.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkOnRemove.Location = New System.Drawing.Point(170, 328)
        Me.chkOnRemove.Name = "chkOnRemove"
        Me.chkOnRemove.Size = New System.Drawing.Size(84, 19)
        Me.chkOnRemove.TabIndex = 19
        Me.chkOnRemove.Text = "OnRemove"
        '
        'chkOnInsert
        '
        Me.chkOnInsert.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chkOnInsert.Enabled = False
        Me.chkOnInsert.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkOnInsert.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkOnInsert.Location = New System.Drawing.Point(97, 328)
        Me.chkOnInsert.Name = "chkOnInsert"
        Me.chkOnInsert.Size = New System.Drawing.Size(72, 19)
        Me.chkOnInsert.TabIndex = 18
        Me.chkOnInsert.Text = "OnInsert"
        '
        'chkOnSet
        '
        Me.chkOnSet.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chkOnSet.Enabled = False
        Me.chkOnSet.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkOnSet.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkOnSet.Location = New System.Drawing.Point(34, 328)
        Me.chkOnSet.Name = "chkOnSet"
        Me.chkOnSet.Size = New System.Drawing.Size(55, 19)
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
        Me.chkEncloseTheInsertedTextInARegion.Location = New System.Drawing.Point(12, 440)
        Me.chkEncloseTheInsertedTextInARegion.Name = "chkEncloseTheInsertedTextInARegion"
        Me.chkEncloseTheInsertedTextInARegion.Size = New System.Drawing.Size(356, 16)
        Me.chkEncloseTheInsertedTextInARegion.TabIndex = 26
        Me.chkEncloseTheInsertedTextInARegion.Text = "&Enclose generated code between #Region / #End Region"
        '
        'txtBaseName
        '
        Me.txtBaseName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtBaseName.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtBaseName.Location = New System.Drawing.Point(142, 100)
        Me.txtBaseName.Name = "txtBaseName"
        Me.txtBaseName.Size = New System.Drawing.Size(323, 21)
        Me.txtBaseName.TabIndex = 6
        Me.txtBaseName.Text = ""
        '
        'chkSerializable
        '
        Me.chkSerializable.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chkSerializable.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkSerializable.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkSerializable.Location = New System.Drawing.Point(12, 352)
        Me.chkSerializable.Name = "chkSerializable"
        Me.chkSerializable.Size = New System.Drawing.Size(360, 28)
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
        Me.chkGenerateComments.Location = New System.Drawing.Point(12, 412)
        Me.chkGenerateComments.Name = "chkGenerateComments"
        Me.chkGenerateComments.Size = New System.Drawing.Size(353, 24)
        Me.chkGenerateComments.TabIndex = 25
        Me.chkGenerateComments.Text = "Generate &XML comments"
        '
        'cmdClose
        '
        Me.cmdClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdClose.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdClose.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdClose.Location = New System.Drawing.Point(400, 475)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.Size = New System.Drawing.Size(66, 24)
        Me.cmdClose.TabIndex = 31
        Me.cmdClose.Text = "&Cancel"
        '
        'cmdHelp
        '
        Me.cmdHelp.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdHelp.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdHelp.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdHelp.Location = New System.Drawing.Point(6, 475)
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.Size = New System.Drawing.Size(66, 24)
        Me.cmdHelp.TabIndex = 28
        Me.cmdHelp.Text = "&Help"
        '
        'cmdInsert
        '
        Me.cmdInsert.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdInsert.Enabled = False
        Me.cmdInsert.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.cmdInsert.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdInsert.Location = New System.Drawing.Point(328, 475)
        Me.cmdInsert.Name = "cmdInsert"
        Me.cmdInsert.Size = New System.Drawing.Size(66, 24)
        Me.cmdInsert.TabIndex = 30
        Me.cmdInsert.Text = "&Insert >>"
        '
        'chkImplementValidations
        '
        Me.chkImplementValidations.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chkImplementValidations.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkImplementValidations.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkImplementValidations.Location = New System.Drawing.Point(12, 300)
        Me.chkImplementValidations.Name = "chkImplementValidations"
        Me.chkImplementValidations.Size = New System.Drawing.Size(322, 28)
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
        Me.chkNestedEnumerator.Location = New System.Drawing.Point(12, 274)
        Me.chkNestedEnumerator.Name = "chkNestedEnumerator"
        Me.chkNestedEnumerator.Size = New System.Drawing.Size(400, 27)
        Me.chkNestedEnumerator.TabIndex = 15
        Me.chkNestedEnumerator.Text = "The e&numerator class should be nested into the main collection class"
        '
        'txtCollectionName
        '
        Me.txtCollectionName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtCollectionName.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtCollectionName.Location = New System.Drawing.Point(142, 128)
        Me.txtCollectionName.Name = "txtCollectionName"
        Me.txtCollectionName.Size = New System.Drawing.Size(323, 21)
        Me.txtCollectionName.TabIndex = 8
        Me.txtCollectionName.Text = ""
        '
        'Label4
        '
        Me.Label4.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label4.AutoSize = True
        Me.Label4.BackColor = System.Drawing.Color.Transparent
        Me.Label4.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(10, 212)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(111, 14)
        Me.Label4.TabIndex = 12
        Me.Label4.Text = "Collection &base class:"
        '
        'cmbBaseClass
        '
        Me.cmbBaseClass.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbBaseClass.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbBaseClass.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbBaseClass.Location = New System.Drawing.Point(142, 208)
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
        Me.frameTitle.Controls.AddRange(New System.Windows.Forms.Control() {Me.lblHint, Me.lblStatic, Me.lblExplanation})
        Me.frameTitle.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.frameTitle.Location = New System.Drawing.Point(-2, -9)
        Me.frameTitle.Name = "frameTitle"
        Me.frameTitle.Size = New System.Drawing.Size(484, 79)
        Me.frameTitle.TabIndex = 0
        Me.frameTitle.TabStop = False
        '
        'lblHint
        '
        Me.lblHint.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblHint.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblHint.Location = New System.Drawing.Point(41, 46)
        Me.lblHint.Name = "lblHint"
        Me.lblHint.Size = New System.Drawing.Size(430, 29)
        Me.lblHint.TabIndex = 3
        Me.lblHint.Text = "Enter here the name of the new collection item (the item's existence is not requi" & _
        "red at this point)."
        '
        'lblStatic
        '
        Me.lblStatic.AutoSize = True
        Me.lblStatic.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblStatic.Location = New System.Drawing.Point(10, 46)
        Me.lblStatic.Name = "lblStatic"
        Me.lblStatic.Size = New System.Drawing.Size(32, 14)
        Me.lblStatic.TabIndex = 2
        Me.lblStatic.Text = "Hint:"
        '
        'lblExplanation
        '
        Me.lblExplanation.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblExplanation.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblExplanation.Location = New System.Drawing.Point(10, 15)
        Me.lblExplanation.Name = "lblExplanation"
        Me.lblExplanation.Size = New System.Drawing.Size(459, 28)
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
        Me.chkOnGet.Location = New System.Drawing.Point(412, 328)
        Me.chkOnGet.Name = "chkOnGet"
        Me.chkOnGet.Size = New System.Drawing.Size(73, 19)
        Me.chkOnGet.TabIndex = 22
        Me.chkOnGet.Text = "OnGet"
        '
        'btnStandards
        '
        Me.btnStandards.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnStandards.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnStandards.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnStandards.Location = New System.Drawing.Point(77, 475)
        Me.btnStandards.Name = "btnStandards"
        Me.btnStandards.Size = New System.Drawing.Size(66, 24)
        Me.btnStandards.TabIndex = 29
        Me.btnStandards.Text = "&Standards"
        '
        'chkNewFile
        '
        Me.chkNewFile.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chkNewFile.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.chkNewFile.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkNewFile.Location = New System.Drawing.Point(142, 146)
        Me.chkNewFile.Name = "chkNewFile"
        Me.chkNewFile.Size = New System.Drawing.Size(360, 28)
        Me.chkNewFile.TabIndex = 9
        Me.chkNewFile.Text = "C&reate a new class file for the generated code"
        '
        'StronglyTypedCollection
        '
        Me.AcceptButton = Me.cmdInsert
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 14)
        Me.CancelButton = Me.cmdClose
        Me.ClientSize = New System.Drawing.Size(472, 506)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.btnStandards, Me.chkOnGet, Me.frameTitle, Me.cmbModifiers, Me.cmbBaseClass, Me.Label4, Me.lblLabel3, Me.Label8, Me.lblCollectionclasssettings, Me.Label2, Me.Label1, Me.Label3, Me.lblLabel4, Me.chkOnValidate, Me.chkOnClear, Me.chkOnRemove, Me.chkOnInsert, Me.chkOnSet, Me.chkEncloseTheInsertedTextInARegion, Me.txtBaseName, Me.chkSerializable, Me.chkGenerateComments, Me.cmdClose, Me.cmdHelp, Me.cmdInsert, Me.chkImplementValidations, Me.chkNestedEnumerator, Me.txtCollectionName, Me.chkNewFile})
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "StronglyTypedCollection"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Insert Strongly Typed Collection Class"
        Me.frameTitle.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
