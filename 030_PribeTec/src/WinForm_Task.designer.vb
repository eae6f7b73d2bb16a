<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class WinForm_Task
    Inherits System.Windows.Forms.Form

    'Descartar substituições de formulário para limpar a lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Exigido pelo Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'OBSERVAÇÃO: o procedimento a seguir é exigido pelo Windows Form Designer
    'Pode ser modificado usando o Windows Form Designer.  
    'Não o modifique usando o editor de códigos.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(WinForm_Task))
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtDescricao = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.txtObservacoes = New System.Windows.Forms.TextBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.cmdGetContactos = New System.Windows.Forms.Button()
        Me.txtPara = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.dtExecutar2 = New System.Windows.Forms.DateTimePicker()
        Me.dtAvisar2 = New System.Windows.Forms.DateTimePicker()
        Me.dtExecutar1 = New System.Windows.Forms.DateTimePicker()
        Me.dtinicio2 = New System.Windows.Forms.DateTimePicker()
        Me.dtAvisar1 = New System.Windows.Forms.DateTimePicker()
        Me.dtinicio1 = New System.Windows.Forms.DateTimePicker()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.BTNAtualizar = New System.Windows.Forms.Button()
        Me.CMBQuem = New System.Windows.Forms.ComboBox()
        Me.CMBADV = New System.Windows.Forms.ComboBox()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.cmbExecutante = New System.Windows.Forms.ComboBox()
        Me.chkCalendar = New System.Windows.Forms.CheckBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.cmbOrderPContrarias = New System.Windows.Forms.ComboBox()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.cmbPartesContrarias = New System.Windows.Forms.ComboBox()
        Me.cmbOrderProcessos = New System.Windows.Forms.ComboBox()
        Me.cmbOrderPastas = New System.Windows.Forms.ComboBox()
        Me.cmbOrderClientes = New System.Windows.Forms.ComboBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.cmdPesquisar2 = New System.Windows.Forms.Button()
        Me.cmdPesquisar1 = New System.Windows.Forms.Button()
        Me.cmdPesquisar = New System.Windows.Forms.Button()
        Me.cmbProcessos = New System.Windows.Forms.ComboBox()
        Me.cmbPastas = New System.Windows.Forms.ComboBox()
        Me.cmbClientes = New System.Windows.Forms.ComboBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.optcheckPartes = New System.Windows.Forms.CheckBox()
        Me.optcheckCliente = New System.Windows.Forms.CheckBox()
        Me.GroupBox6 = New System.Windows.Forms.GroupBox()
        Me.chklstAttachs = New System.Windows.Forms.CheckedListBox()
        Me.Ficheiros = New System.Windows.Forms.Button()
        Me.GroupBox7 = New System.Windows.Forms.GroupBox()
        Me.txtName = New System.Windows.Forms.TextBox()
        Me.chkCalendarGrupo = New System.Windows.Forms.CheckBox()
        Me.chkCalendarold = New System.Windows.Forms.CheckBox()
        Me.cmdGravar = New System.Windows.Forms.Button()
        Me.cmdCancelarTarefa = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lblWho = New System.Windows.Forms.Label()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox6.SuspendLayout()
        Me.GroupBox7.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        Me.Label3.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.Label3.Location = New System.Drawing.Point(6, 88)
        Me.Label3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(59, 19)
        Me.Label3.TabIndex = 6
        Me.Label3.Text = "Assunto"
        '
        'txtDescricao
        '
        Me.txtDescricao.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtDescricao.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtDescricao.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.txtDescricao.Location = New System.Drawing.Point(6, 110)
        Me.txtDescricao.Margin = New System.Windows.Forms.Padding(4)
        Me.txtDescricao.Multiline = True
        Me.txtDescricao.Name = "txtDescricao"
        Me.txtDescricao.Size = New System.Drawing.Size(729, 25)
        Me.txtDescricao.TabIndex = 1
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.BackColor = System.Drawing.Color.Transparent
        Me.Label4.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.Label4.Location = New System.Drawing.Point(6, 141)
        Me.Label4.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(87, 19)
        Me.Label4.TabIndex = 8
        Me.Label4.Text = "Observações"
        '
        'txtObservacoes
        '
        Me.txtObservacoes.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtObservacoes.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtObservacoes.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.txtObservacoes.Location = New System.Drawing.Point(6, 164)
        Me.txtObservacoes.Margin = New System.Windows.Forms.Padding(4)
        Me.txtObservacoes.Multiline = True
        Me.txtObservacoes.Name = "txtObservacoes"
        Me.txtObservacoes.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtObservacoes.Size = New System.Drawing.Size(749, 68)
        Me.txtObservacoes.TabIndex = 2
        '
        'GroupBox1
        '
        Me.GroupBox1.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox1.Controls.Add(Me.cmdGetContactos)
        Me.GroupBox1.Controls.Add(Me.txtPara)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.GroupBox1.Location = New System.Drawing.Point(7, 240)
        Me.GroupBox1.Margin = New System.Windows.Forms.Padding(4)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Padding = New System.Windows.Forms.Padding(4)
        Me.GroupBox1.Size = New System.Drawing.Size(748, 59)
        Me.GroupBox1.TabIndex = 10
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Notificar outros participantes (email)"
        '
        'cmdGetContactos
        '
        Me.cmdGetContactos.FlatAppearance.BorderSize = 0
        Me.cmdGetContactos.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdGetContactos.Image = My.Resources.Resources.novo_28x28
        Me.cmdGetContactos.Location = New System.Drawing.Point(702, 14)
        Me.cmdGetContactos.Margin = New System.Windows.Forms.Padding(4)
        Me.cmdGetContactos.Name = "cmdGetContactos"
        Me.cmdGetContactos.Size = New System.Drawing.Size(30, 35)
        Me.cmdGetContactos.TabIndex = 2
        Me.cmdGetContactos.UseVisualStyleBackColor = True
        '
        'txtPara
        '
        Me.txtPara.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtPara.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.txtPara.Location = New System.Drawing.Point(51, 22)
        Me.txtPara.Margin = New System.Windows.Forms.Padding(4)
        Me.txtPara.Multiline = True
        Me.txtPara.Name = "txtPara"
        Me.txtPara.Size = New System.Drawing.Size(644, 25)
        Me.txtPara.TabIndex = 3
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.Label5.Location = New System.Drawing.Point(6, 24)
        Me.Label5.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(36, 19)
        Me.Label5.TabIndex = 0
        Me.Label5.Text = "Para"
        '
        'GroupBox2
        '
        Me.GroupBox2.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox2.Controls.Add(Me.Label12)
        Me.GroupBox2.Controls.Add(Me.Label10)
        Me.GroupBox2.Controls.Add(Me.Label2)
        Me.GroupBox2.Controls.Add(Me.dtExecutar2)
        Me.GroupBox2.Controls.Add(Me.dtAvisar2)
        Me.GroupBox2.Controls.Add(Me.dtExecutar1)
        Me.GroupBox2.Controls.Add(Me.dtinicio2)
        Me.GroupBox2.Controls.Add(Me.dtAvisar1)
        Me.GroupBox2.Controls.Add(Me.dtinicio1)
        Me.GroupBox2.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.GroupBox2.Location = New System.Drawing.Point(6, 307)
        Me.GroupBox2.Margin = New System.Windows.Forms.Padding(4)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Padding = New System.Windows.Forms.Padding(4)
        Me.GroupBox2.Size = New System.Drawing.Size(380, 132)
        Me.GroupBox2.TabIndex = 11
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Datas"
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(12, 98)
        Me.Label12.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(83, 19)
        Me.Label12.TabIndex = 12
        Me.Label12.Text = "Executar até"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(20, 65)
        Me.Label10.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(69, 19)
        Me.Label10.TabIndex = 11
        Me.Label10.Text = "Avisar em"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 28)
        Me.Label2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(78, 19)
        Me.Label2.TabIndex = 10
        Me.Label2.Text = "Iniciada em"
        '
        'dtExecutar2
        '
        Me.dtExecutar2.Format = System.Windows.Forms.DateTimePickerFormat.Time
        Me.dtExecutar2.Location = New System.Drawing.Point(256, 92)
        Me.dtExecutar2.Margin = New System.Windows.Forms.Padding(4)
        Me.dtExecutar2.Name = "dtExecutar2"
        Me.dtExecutar2.Size = New System.Drawing.Size(102, 26)
        Me.dtExecutar2.TabIndex = 9
        '
        'dtAvisar2
        '
        Me.dtAvisar2.Format = System.Windows.Forms.DateTimePickerFormat.Time
        Me.dtAvisar2.Location = New System.Drawing.Point(256, 58)
        Me.dtAvisar2.Margin = New System.Windows.Forms.Padding(4)
        Me.dtAvisar2.Name = "dtAvisar2"
        Me.dtAvisar2.Size = New System.Drawing.Size(102, 26)
        Me.dtAvisar2.TabIndex = 7
        '
        'dtExecutar1
        '
        Me.dtExecutar1.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtExecutar1.Location = New System.Drawing.Point(114, 92)
        Me.dtExecutar1.Margin = New System.Windows.Forms.Padding(4)
        Me.dtExecutar1.Name = "dtExecutar1"
        Me.dtExecutar1.Size = New System.Drawing.Size(134, 26)
        Me.dtExecutar1.TabIndex = 8
        '
        'dtinicio2
        '
        Me.dtinicio2.Format = System.Windows.Forms.DateTimePickerFormat.Time
        Me.dtinicio2.Location = New System.Drawing.Point(256, 25)
        Me.dtinicio2.Margin = New System.Windows.Forms.Padding(4)
        Me.dtinicio2.Name = "dtinicio2"
        Me.dtinicio2.Size = New System.Drawing.Size(102, 26)
        Me.dtinicio2.TabIndex = 5
        '
        'dtAvisar1
        '
        Me.dtAvisar1.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtAvisar1.Location = New System.Drawing.Point(114, 60)
        Me.dtAvisar1.Margin = New System.Windows.Forms.Padding(4)
        Me.dtAvisar1.Name = "dtAvisar1"
        Me.dtAvisar1.Size = New System.Drawing.Size(134, 26)
        Me.dtAvisar1.TabIndex = 6
        '
        'dtinicio1
        '
        Me.dtinicio1.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtinicio1.Location = New System.Drawing.Point(114, 25)
        Me.dtinicio1.Margin = New System.Windows.Forms.Padding(4)
        Me.dtinicio1.Name = "dtinicio1"
        Me.dtinicio1.Size = New System.Drawing.Size(134, 26)
        Me.dtinicio1.TabIndex = 4
        '
        'GroupBox5
        '
        Me.GroupBox5.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox5.Controls.Add(Me.GroupBox3)
        Me.GroupBox5.Controls.Add(Me.cmbExecutante)
        Me.GroupBox5.Controls.Add(Me.chkCalendar)
        Me.GroupBox5.Controls.Add(Me.Label13)
        Me.GroupBox5.Controls.Add(Me.Label11)
        Me.GroupBox5.Controls.Add(Me.cmbOrderPContrarias)
        Me.GroupBox5.Controls.Add(Me.Button1)
        Me.GroupBox5.Controls.Add(Me.cmbPartesContrarias)
        Me.GroupBox5.Controls.Add(Me.cmbOrderProcessos)
        Me.GroupBox5.Controls.Add(Me.cmbOrderPastas)
        Me.GroupBox5.Controls.Add(Me.cmbOrderClientes)
        Me.GroupBox5.Controls.Add(Me.Label9)
        Me.GroupBox5.Controls.Add(Me.cmdPesquisar2)
        Me.GroupBox5.Controls.Add(Me.cmdPesquisar1)
        Me.GroupBox5.Controls.Add(Me.cmdPesquisar)
        Me.GroupBox5.Controls.Add(Me.cmbProcessos)
        Me.GroupBox5.Controls.Add(Me.cmbPastas)
        Me.GroupBox5.Controls.Add(Me.cmbClientes)
        Me.GroupBox5.Controls.Add(Me.Label8)
        Me.GroupBox5.Controls.Add(Me.Label7)
        Me.GroupBox5.Controls.Add(Me.Label6)
        Me.GroupBox5.Controls.Add(Me.optcheckPartes)
        Me.GroupBox5.Controls.Add(Me.optcheckCliente)
        Me.GroupBox5.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox5.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.GroupBox5.Location = New System.Drawing.Point(8, 447)
        Me.GroupBox5.Margin = New System.Windows.Forms.Padding(4)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Padding = New System.Windows.Forms.Padding(4)
        Me.GroupBox5.Size = New System.Drawing.Size(749, 317)
        Me.GroupBox5.TabIndex = 14
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "Classificação"
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.BTNAtualizar)
        Me.GroupBox3.Controls.Add(Me.CMBQuem)
        Me.GroupBox3.Controls.Add(Me.CMBADV)
        Me.GroupBox3.Controls.Add(Me.Button2)
        Me.GroupBox3.Location = New System.Drawing.Point(7, 15)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(591, 54)
        Me.GroupBox3.TabIndex = 79
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Advogados"
        '
        'BTNAtualizar
        '
        Me.BTNAtualizar.Location = New System.Drawing.Point(464, 18)
        Me.BTNAtualizar.Margin = New System.Windows.Forms.Padding(4)
        Me.BTNAtualizar.Name = "BTNAtualizar"
        Me.BTNAtualizar.Size = New System.Drawing.Size(79, 27)
        Me.BTNAtualizar.TabIndex = 78
        Me.BTNAtualizar.Text = "Atualizar"
        Me.BTNAtualizar.UseVisualStyleBackColor = True
        '
        'CMBQuem
        '
        Me.CMBQuem.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CMBQuem.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CMBQuem.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CMBQuem.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CMBQuem.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.CMBQuem.FormattingEnabled = True
        Me.CMBQuem.Items.AddRange(New Object() {"Ambos", "Responsável", "Sub-Responsável"})
        Me.CMBQuem.Location = New System.Drawing.Point(7, 17)
        Me.CMBQuem.Margin = New System.Windows.Forms.Padding(4)
        Me.CMBQuem.Name = "CMBQuem"
        Me.CMBQuem.Size = New System.Drawing.Size(189, 27)
        Me.CMBQuem.Sorted = True
        Me.CMBQuem.TabIndex = 76
        '
        'CMBADV
        '
        Me.CMBADV.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CMBADV.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CMBADV.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CMBADV.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CMBADV.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.CMBADV.FormattingEnabled = True
        Me.CMBADV.Location = New System.Drawing.Point(218, 18)
        Me.CMBADV.Margin = New System.Windows.Forms.Padding(4)
        Me.CMBADV.Name = "CMBADV"
        Me.CMBADV.Size = New System.Drawing.Size(238, 27)
        Me.CMBADV.Sorted = True
        Me.CMBADV.TabIndex = 77
        '
        'Button2
        '
        Me.Button2.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Button2.BackgroundImage = My.Resources.Resources.Encontrar
        Me.Button2.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.Button2.Enabled = False
        Me.Button2.FlatAppearance.BorderSize = 0
        Me.Button2.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button2.Location = New System.Drawing.Point(551, 18)
        Me.Button2.Margin = New System.Windows.Forms.Padding(4)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(26, 26)
        Me.Button2.TabIndex = 61
        Me.Button2.UseVisualStyleBackColor = True
        '
        'cmbExecutante
        '
        Me.cmbExecutante.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmbExecutante.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.cmbExecutante.FormattingEnabled = True
        Me.cmbExecutante.Location = New System.Drawing.Point(98, 259)
        Me.cmbExecutante.Margin = New System.Windows.Forms.Padding(4)
        Me.cmbExecutante.Name = "cmbExecutante"
        Me.cmbExecutante.Size = New System.Drawing.Size(493, 27)
        Me.cmbExecutante.Sorted = True
        Me.cmbExecutante.TabIndex = 21
        '
        'chkCalendar
        '
        Me.chkCalendar.AutoSize = True
        Me.chkCalendar.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.chkCalendar.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.chkCalendar.Location = New System.Drawing.Point(98, 293)
        Me.chkCalendar.Margin = New System.Windows.Forms.Padding(4)
        Me.chkCalendar.Name = "chkCalendar"
        Me.chkCalendar.Size = New System.Drawing.Size(187, 23)
        Me.chkCalendar.TabIndex = 20
        Me.chkCalendar.Text = "Sincroniza com Calendário"
        Me.chkCalendar.UseVisualStyleBackColor = True
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label13.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.Label13.Location = New System.Drawing.Point(11, 264)
        Me.Label13.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(75, 19)
        Me.Label13.TabIndex = 19
        Me.Label13.Text = "Executante"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label11.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.Label11.Location = New System.Drawing.Point(12, 121)
        Me.Label11.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(114, 19)
        Me.Label11.TabIndex = 18
        Me.Label11.Text = "Partes Contrárias"
        '
        'cmbOrderPContrarias
        '
        Me.cmbOrderPContrarias.Enabled = False
        Me.cmbOrderPContrarias.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmbOrderPContrarias.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.cmbOrderPContrarias.FormattingEnabled = True
        Me.cmbOrderPContrarias.Location = New System.Drawing.Point(632, 150)
        Me.cmbOrderPContrarias.Margin = New System.Windows.Forms.Padding(4)
        Me.cmbOrderPContrarias.Name = "cmbOrderPContrarias"
        Me.cmbOrderPContrarias.Size = New System.Drawing.Size(94, 27)
        Me.cmbOrderPContrarias.TabIndex = 17
        '
        'Button1
        '
        Me.Button1.FlatAppearance.BorderSize = 0
        Me.Button1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button1.Image = CType(resources.GetObject("Button1.Image"), System.Drawing.Image)
        Me.Button1.Location = New System.Drawing.Point(602, 150)
        Me.Button1.Margin = New System.Windows.Forms.Padding(4)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(22, 26)
        Me.Button1.TabIndex = 16
        Me.Button1.UseVisualStyleBackColor = True
        Me.Button1.Visible = False
        '
        'cmbPartesContrarias
        '
        Me.cmbPartesContrarias.Enabled = False
        Me.cmbPartesContrarias.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmbPartesContrarias.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.cmbPartesContrarias.FormattingEnabled = True
        Me.cmbPartesContrarias.Location = New System.Drawing.Point(16, 150)
        Me.cmbPartesContrarias.Margin = New System.Windows.Forms.Padding(4)
        Me.cmbPartesContrarias.Name = "cmbPartesContrarias"
        Me.cmbPartesContrarias.Size = New System.Drawing.Size(575, 27)
        Me.cmbPartesContrarias.Sorted = True
        Me.cmbPartesContrarias.TabIndex = 15
        '
        'cmbOrderProcessos
        '
        Me.cmbOrderProcessos.Enabled = False
        Me.cmbOrderProcessos.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmbOrderProcessos.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.cmbOrderProcessos.FormattingEnabled = True
        Me.cmbOrderProcessos.Location = New System.Drawing.Point(630, 220)
        Me.cmbOrderProcessos.Margin = New System.Windows.Forms.Padding(4)
        Me.cmbOrderProcessos.Name = "cmbOrderProcessos"
        Me.cmbOrderProcessos.Size = New System.Drawing.Size(94, 27)
        Me.cmbOrderProcessos.TabIndex = 14
        '
        'cmbOrderPastas
        '
        Me.cmbOrderPastas.Enabled = False
        Me.cmbOrderPastas.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmbOrderPastas.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.cmbOrderPastas.FormattingEnabled = True
        Me.cmbOrderPastas.Location = New System.Drawing.Point(631, 185)
        Me.cmbOrderPastas.Margin = New System.Windows.Forms.Padding(4)
        Me.cmbOrderPastas.Name = "cmbOrderPastas"
        Me.cmbOrderPastas.Size = New System.Drawing.Size(93, 27)
        Me.cmbOrderPastas.TabIndex = 13
        '
        'cmbOrderClientes
        '
        Me.cmbOrderClientes.Enabled = False
        Me.cmbOrderClientes.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmbOrderClientes.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.cmbOrderClientes.FormattingEnabled = True
        Me.cmbOrderClientes.Location = New System.Drawing.Point(633, 91)
        Me.cmbOrderClientes.Margin = New System.Windows.Forms.Padding(4)
        Me.cmbOrderClientes.Name = "cmbOrderClientes"
        Me.cmbOrderClientes.Size = New System.Drawing.Size(94, 27)
        Me.cmbOrderClientes.TabIndex = 12
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(651, 68)
        Me.Label9.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(76, 19)
        Me.Label9.TabIndex = 11
        Me.Label9.Text = "Ordenação"
        '
        'cmdPesquisar2
        '
        Me.cmdPesquisar2.FlatAppearance.BorderSize = 0
        Me.cmdPesquisar2.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdPesquisar2.Image = CType(resources.GetObject("cmdPesquisar2.Image"), System.Drawing.Image)
        Me.cmdPesquisar2.Location = New System.Drawing.Point(601, 220)
        Me.cmdPesquisar2.Margin = New System.Windows.Forms.Padding(4)
        Me.cmdPesquisar2.Name = "cmdPesquisar2"
        Me.cmdPesquisar2.Size = New System.Drawing.Size(22, 26)
        Me.cmdPesquisar2.TabIndex = 10
        Me.cmdPesquisar2.UseVisualStyleBackColor = True
        Me.cmdPesquisar2.Visible = False
        '
        'cmdPesquisar1
        '
        Me.cmdPesquisar1.FlatAppearance.BorderSize = 0
        Me.cmdPesquisar1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdPesquisar1.Image = CType(resources.GetObject("cmdPesquisar1.Image"), System.Drawing.Image)
        Me.cmdPesquisar1.Location = New System.Drawing.Point(601, 185)
        Me.cmdPesquisar1.Margin = New System.Windows.Forms.Padding(4)
        Me.cmdPesquisar1.Name = "cmdPesquisar1"
        Me.cmdPesquisar1.Size = New System.Drawing.Size(22, 26)
        Me.cmdPesquisar1.TabIndex = 9
        Me.cmdPesquisar1.UseVisualStyleBackColor = True
        Me.cmdPesquisar1.Visible = False
        '
        'cmdPesquisar
        '
        Me.cmdPesquisar.FlatAppearance.BorderSize = 0
        Me.cmdPesquisar.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdPesquisar.Image = CType(resources.GetObject("cmdPesquisar.Image"), System.Drawing.Image)
        Me.cmdPesquisar.Location = New System.Drawing.Point(601, 91)
        Me.cmdPesquisar.Margin = New System.Windows.Forms.Padding(4)
        Me.cmdPesquisar.Name = "cmdPesquisar"
        Me.cmdPesquisar.Size = New System.Drawing.Size(22, 26)
        Me.cmdPesquisar.TabIndex = 8
        Me.cmdPesquisar.UseVisualStyleBackColor = True
        Me.cmdPesquisar.Visible = False
        '
        'cmbProcessos
        '
        Me.cmbProcessos.Enabled = False
        Me.cmbProcessos.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmbProcessos.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.cmbProcessos.FormattingEnabled = True
        Me.cmbProcessos.Location = New System.Drawing.Point(98, 220)
        Me.cmbProcessos.Margin = New System.Windows.Forms.Padding(4)
        Me.cmbProcessos.Name = "cmbProcessos"
        Me.cmbProcessos.Size = New System.Drawing.Size(493, 27)
        Me.cmbProcessos.Sorted = True
        Me.cmbProcessos.TabIndex = 13
        '
        'cmbPastas
        '
        Me.cmbPastas.Enabled = False
        Me.cmbPastas.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmbPastas.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.cmbPastas.FormattingEnabled = True
        Me.cmbPastas.Location = New System.Drawing.Point(98, 185)
        Me.cmbPastas.Margin = New System.Windows.Forms.Padding(4)
        Me.cmbPastas.Name = "cmbPastas"
        Me.cmbPastas.Size = New System.Drawing.Size(493, 27)
        Me.cmbPastas.Sorted = True
        Me.cmbPastas.TabIndex = 12
        '
        'cmbClientes
        '
        Me.cmbClientes.Enabled = False
        Me.cmbClientes.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmbClientes.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.cmbClientes.FormattingEnabled = True
        Me.cmbClientes.Location = New System.Drawing.Point(14, 90)
        Me.cmbClientes.Margin = New System.Windows.Forms.Padding(4)
        Me.cmbClientes.Name = "cmbClientes"
        Me.cmbClientes.Size = New System.Drawing.Size(575, 27)
        Me.cmbClientes.Sorted = True
        Me.cmbClientes.TabIndex = 11
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.Label8.Location = New System.Drawing.Point(11, 224)
        Me.Label8.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(69, 19)
        Me.Label8.TabIndex = 4
        Me.Label8.Text = "Processos"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.Label7.Location = New System.Drawing.Point(11, 191)
        Me.Label7.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(48, 19)
        Me.Label7.TabIndex = 3
        Me.Label7.Text = "Pastas"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.Label6.Location = New System.Drawing.Point(10, 65)
        Me.Label6.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(57, 19)
        Me.Label6.TabIndex = 2
        Me.Label6.Text = "Clientes"
        '
        'optcheckPartes
        '
        Me.optcheckPartes.AutoSize = True
        Me.optcheckPartes.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.optcheckPartes.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optcheckPartes.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.optcheckPartes.Location = New System.Drawing.Point(606, 15)
        Me.optcheckPartes.Margin = New System.Windows.Forms.Padding(4)
        Me.optcheckPartes.Name = "optcheckPartes"
        Me.optcheckPartes.Size = New System.Drawing.Size(132, 23)
        Me.optcheckPartes.TabIndex = 1
        Me.optcheckPartes.Text = "Partes Contrárias"
        Me.optcheckPartes.UseVisualStyleBackColor = True
        Me.optcheckPartes.Visible = False
        '
        'optcheckCliente
        '
        Me.optcheckCliente.AutoSize = True
        Me.optcheckCliente.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.optcheckCliente.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optcheckCliente.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.optcheckCliente.Location = New System.Drawing.Point(605, 41)
        Me.optcheckCliente.Margin = New System.Windows.Forms.Padding(4)
        Me.optcheckCliente.Name = "optcheckCliente"
        Me.optcheckCliente.Size = New System.Drawing.Size(75, 23)
        Me.optcheckCliente.TabIndex = 10
        Me.optcheckCliente.Text = "Clientes"
        Me.optcheckCliente.UseVisualStyleBackColor = True
        Me.optcheckCliente.Visible = False
        '
        'GroupBox6
        '
        Me.GroupBox6.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox6.Controls.Add(Me.chklstAttachs)
        Me.GroupBox6.Controls.Add(Me.Ficheiros)
        Me.GroupBox6.Location = New System.Drawing.Point(395, 307)
        Me.GroupBox6.Margin = New System.Windows.Forms.Padding(4)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Padding = New System.Windows.Forms.Padding(4)
        Me.GroupBox6.Size = New System.Drawing.Size(362, 132)
        Me.GroupBox6.TabIndex = 15
        Me.GroupBox6.TabStop = False
        Me.GroupBox6.Text = "Anexos"
        '
        'chklstAttachs
        '
        Me.chklstAttachs.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.chklstAttachs.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chklstAttachs.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.chklstAttachs.FormattingEnabled = True
        Me.chklstAttachs.Location = New System.Drawing.Point(52, 26)
        Me.chklstAttachs.Margin = New System.Windows.Forms.Padding(4)
        Me.chklstAttachs.Name = "chklstAttachs"
        Me.chklstAttachs.Size = New System.Drawing.Size(294, 84)
        Me.chklstAttachs.TabIndex = 14
        '
        'Ficheiros
        '
        Me.Ficheiros.FlatAppearance.BorderSize = 0
        Me.Ficheiros.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Ficheiros.Image = My.Resources.Resources.documento
        Me.Ficheiros.Location = New System.Drawing.Point(8, 26)
        Me.Ficheiros.Margin = New System.Windows.Forms.Padding(4)
        Me.Ficheiros.Name = "Ficheiros"
        Me.Ficheiros.Size = New System.Drawing.Size(30, 35)
        Me.Ficheiros.TabIndex = 0
        Me.Ficheiros.UseVisualStyleBackColor = True
        '
        'GroupBox7
        '
        Me.GroupBox7.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox7.Controls.Add(Me.txtName)
        Me.GroupBox7.Controls.Add(Me.chkCalendarGrupo)
        Me.GroupBox7.Controls.Add(Me.chkCalendarold)
        Me.GroupBox7.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox7.Location = New System.Drawing.Point(523, 741)
        Me.GroupBox7.Margin = New System.Windows.Forms.Padding(4)
        Me.GroupBox7.Name = "GroupBox7"
        Me.GroupBox7.Padding = New System.Windows.Forms.Padding(4)
        Me.GroupBox7.Size = New System.Drawing.Size(211, 61)
        Me.GroupBox7.TabIndex = 16
        Me.GroupBox7.TabStop = False
        Me.GroupBox7.Text = "Calendário"
        Me.GroupBox7.Visible = False
        '
        'txtName
        '
        Me.txtName.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtName.Location = New System.Drawing.Point(402, 48)
        Me.txtName.Margin = New System.Windows.Forms.Padding(4)
        Me.txtName.Multiline = True
        Me.txtName.Name = "txtName"
        Me.txtName.Size = New System.Drawing.Size(325, 25)
        Me.txtName.TabIndex = 17
        Me.txtName.Visible = False
        '
        'chkCalendarGrupo
        '
        Me.chkCalendarGrupo.AutoSize = True
        Me.chkCalendarGrupo.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.chkCalendarGrupo.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.chkCalendarGrupo.Location = New System.Drawing.Point(10, 51)
        Me.chkCalendarGrupo.Margin = New System.Windows.Forms.Padding(4)
        Me.chkCalendarGrupo.Name = "chkCalendarGrupo"
        Me.chkCalendarGrupo.Size = New System.Drawing.Size(371, 23)
        Me.chkCalendarGrupo.TabIndex = 16
        Me.chkCalendarGrupo.Text = "Sincroniza com Calendário de Grupo (partilhado), Conta "
        Me.chkCalendarGrupo.UseVisualStyleBackColor = True
        Me.chkCalendarGrupo.Visible = False
        '
        'chkCalendarold
        '
        Me.chkCalendarold.AutoSize = True
        Me.chkCalendarold.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.chkCalendarold.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.chkCalendarold.Location = New System.Drawing.Point(10, 22)
        Me.chkCalendarold.Margin = New System.Windows.Forms.Padding(4)
        Me.chkCalendarold.Name = "chkCalendarold"
        Me.chkCalendarold.Size = New System.Drawing.Size(187, 23)
        Me.chkCalendarold.TabIndex = 15
        Me.chkCalendarold.Text = "Sincroniza com Calendário"
        Me.chkCalendarold.UseVisualStyleBackColor = True
        '
        'cmdGravar
        '
        Me.cmdGravar.FlatAppearance.BorderSize = 0
        Me.cmdGravar.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdGravar.Image = My.Resources.Resources.salvar_28x28
        Me.cmdGravar.Location = New System.Drawing.Point(659, 65)
        Me.cmdGravar.Margin = New System.Windows.Forms.Padding(4)
        Me.cmdGravar.Name = "cmdGravar"
        Me.cmdGravar.Size = New System.Drawing.Size(32, 38)
        Me.cmdGravar.TabIndex = 19
        Me.cmdGravar.UseVisualStyleBackColor = True
        '
        'cmdCancelarTarefa
        '
        Me.cmdCancelarTarefa.FlatAppearance.BorderSize = 0
        Me.cmdCancelarTarefa.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdCancelarTarefa.Image = My.Resources.Resources.cancelar
        Me.cmdCancelarTarefa.Location = New System.Drawing.Point(702, 65)
        Me.cmdCancelarTarefa.Margin = New System.Windows.Forms.Padding(4)
        Me.cmdCancelarTarefa.Name = "cmdCancelarTarefa"
        Me.cmdCancelarTarefa.Size = New System.Drawing.Size(32, 38)
        Me.cmdCancelarTarefa.TabIndex = 18
        Me.cmdCancelarTarefa.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.Color.FromArgb(CType(CType(238, Byte), Integer), CType(CType(238, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.Label1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Label1.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(46, Byte), Integer), CType(CType(106, Byte), Integer), CType(CType(179, Byte), Integer))
        Me.Label1.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Label1.Location = New System.Drawing.Point(6, 11)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(284, 28)
        Me.Label1.TabIndex = 31
        Me.Label1.Text = "Nova Diligência - Calendário"
        '
        'lblWho
        '
        Me.lblWho.AutoSize = True
        Me.lblWho.BackColor = System.Drawing.Color.Transparent
        Me.lblWho.Enabled = False
        Me.lblWho.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.lblWho.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblWho.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lblWho.Location = New System.Drawing.Point(6, 786)
        Me.lblWho.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblWho.Name = "lblWho"
        Me.lblWho.Size = New System.Drawing.Size(52, 19)
        Me.lblWho.TabIndex = 83
        Me.lblWho.Text = "lblWho"
        Me.lblWho.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'WinForm_Task
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(120.0!, 120.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(238, Byte), Integer), CType(CType(238, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(759, 814)
        Me.Controls.Add(Me.lblWho)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.cmdGravar)
        Me.Controls.Add(Me.cmdCancelarTarefa)
        Me.Controls.Add(Me.GroupBox7)
        Me.Controls.Add(Me.GroupBox6)
        Me.Controls.Add(Me.GroupBox5)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.txtObservacoes)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.txtDescricao)
        Me.Controls.Add(Me.Label3)
        Me.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.Name = "WinForm_Task"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox6.ResumeLayout(False)
        Me.GroupBox7.ResumeLayout(False)
        Me.GroupBox7.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtDescricao As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txtObservacoes As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents cmdGetContactos As System.Windows.Forms.Button
    Friend WithEvents txtPara As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents dtinicio2 As System.Windows.Forms.DateTimePicker
    Friend WithEvents dtinicio1 As System.Windows.Forms.DateTimePicker
    Friend WithEvents dtAvisar2 As System.Windows.Forms.DateTimePicker
    Friend WithEvents dtAvisar1 As System.Windows.Forms.DateTimePicker
    Friend WithEvents dtExecutar2 As System.Windows.Forms.DateTimePicker
    Friend WithEvents dtExecutar1 As System.Windows.Forms.DateTimePicker
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents cmbOrderProcessos As System.Windows.Forms.ComboBox
    Friend WithEvents cmbOrderPastas As System.Windows.Forms.ComboBox
    Friend WithEvents cmbOrderClientes As System.Windows.Forms.ComboBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents cmdPesquisar2 As System.Windows.Forms.Button
    Friend WithEvents cmdPesquisar1 As System.Windows.Forms.Button
    Friend WithEvents cmdPesquisar As System.Windows.Forms.Button
    Friend WithEvents cmbProcessos As System.Windows.Forms.ComboBox
    Friend WithEvents cmbPastas As System.Windows.Forms.ComboBox
    Friend WithEvents cmbClientes As System.Windows.Forms.ComboBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents optcheckPartes As System.Windows.Forms.CheckBox
    Friend WithEvents optcheckCliente As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox6 As System.Windows.Forms.GroupBox
    Friend WithEvents chklstAttachs As System.Windows.Forms.CheckedListBox
    Friend WithEvents Ficheiros As System.Windows.Forms.Button
    Friend WithEvents GroupBox7 As System.Windows.Forms.GroupBox
    Friend WithEvents txtName As System.Windows.Forms.TextBox
    Friend WithEvents chkCalendarGrupo As System.Windows.Forms.CheckBox
    Friend WithEvents chkCalendarold As System.Windows.Forms.CheckBox
    Friend WithEvents cmdCancelarTarefa As System.Windows.Forms.Button
    Friend WithEvents cmdGravar As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lblWho As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents cmbOrderPContrarias As System.Windows.Forms.ComboBox
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents cmbPartesContrarias As System.Windows.Forms.ComboBox
    Friend WithEvents cmbExecutante As System.Windows.Forms.ComboBox
    Friend WithEvents chkCalendar As System.Windows.Forms.CheckBox
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents BTNAtualizar As System.Windows.Forms.Button
    Friend WithEvents CMBQuem As System.Windows.Forms.ComboBox
    Friend WithEvents CMBADV As System.Windows.Forms.ComboBox
    Friend WithEvents Button2 As System.Windows.Forms.Button
End Class
