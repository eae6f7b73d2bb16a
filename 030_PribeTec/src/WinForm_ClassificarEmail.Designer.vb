Partial Public Class WinForm_ClassificarEmail

    ''' <summary>The classify window's controls: the mail (sender, subject, attachments, date), the
    ''' client, folder and task lists, the opposing party, case and act lists, who and the buttons.</summary>
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.gbEMail = New System.Windows.Forms.GroupBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.txtDe = New System.Windows.Forms.TextBox
        Me.cmbDe = New System.Windows.Forms.ComboBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.txtAssunto = New System.Windows.Forms.TextBox
        Me.cmbAssunto = New System.Windows.Forms.ComboBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.cmbFicheiros = New System.Windows.Forms.CheckedListBox
        Me.chkGetAll = New System.Windows.Forms.CheckBox
        Me.chkUndoGetAll = New System.Windows.Forms.CheckBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.cmbData = New System.Windows.Forms.ComboBox
        Me.chkCorreioEnviado = New System.Windows.Forms.CheckBox
        Me.CheckBox1 = New System.Windows.Forms.CheckBox
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.cmbClientes = New System.Windows.Forms.ComboBox
        Me.cmbOrdenaClientes = New System.Windows.Forms.ComboBox
        Me.cmdPesquisar = New System.Windows.Forms.Button
        Me.Label6 = New System.Windows.Forms.Label
        Me.cmbPastas = New System.Windows.Forms.ComboBox
        Me.cmbOrdenaPastas = New System.Windows.Forms.ComboBox
        Me.cmdPesquisar2 = New System.Windows.Forms.Button
        Me.Label7 = New System.Windows.Forms.Label
        Me.cmbTarefas = New System.Windows.Forms.ComboBox
        Me.butFindTarefas = New System.Windows.Forms.Button
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.LabvPCT = New System.Windows.Forms.Label
        Me.cmbPCT = New System.Windows.Forms.ComboBox
        Me.cmbOrdenaPCT = New System.Windows.Forms.ComboBox
        Me.cmdPesquisarPCT = New System.Windows.Forms.Button
        Me.Label8 = New System.Windows.Forms.Label
        Me.cmbProcessos = New System.Windows.Forms.ComboBox
        Me.cmbOrdenaProcessos = New System.Windows.Forms.ComboBox
        Me.cmdPesquisar3 = New System.Windows.Forms.Button
        Me.Label9 = New System.Windows.Forms.Label
        Me.cmbActos = New System.Windows.Forms.ComboBox
        Me.ButFindActos = New System.Windows.Forms.Button
        Me.Label10 = New System.Windows.Forms.Label
        Me.CMBQuem = New System.Windows.Forms.ComboBox
        Me.CMBADV = New System.Windows.Forms.ComboBox
        Me.BTNAtualizar = New System.Windows.Forms.Button
        Me.cmdClassificar = New System.Windows.Forms.Button
        Me.cmdCancelar = New System.Windows.Forms.Button
        Me.lblMilevex = New System.Windows.Forms.Label
        Me.lblWho = New System.Windows.Forms.Label
        Me.gbEMail.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'gbEMail
        '
        Me.gbEMail.Location = New System.Drawing.Point(8, 8)
        Me.gbEMail.Name = "gbEMail"
        Me.gbEMail.Size = New System.Drawing.Size(744, 170)
        Me.gbEMail.Text = "E-mail"
        Me.gbEMail.Controls.Add(Me.Label1)
        Me.gbEMail.Controls.Add(Me.txtDe)
        Me.gbEMail.Controls.Add(Me.cmbDe)
        Me.gbEMail.Controls.Add(Me.Label2)
        Me.gbEMail.Controls.Add(Me.txtAssunto)
        Me.gbEMail.Controls.Add(Me.cmbAssunto)
        Me.gbEMail.Controls.Add(Me.Label3)
        Me.gbEMail.Controls.Add(Me.cmbFicheiros)
        Me.gbEMail.Controls.Add(Me.chkGetAll)
        Me.gbEMail.Controls.Add(Me.chkUndoGetAll)
        Me.gbEMail.Controls.Add(Me.Label4)
        Me.gbEMail.Controls.Add(Me.cmbData)
        Me.gbEMail.Controls.Add(Me.chkCorreioEnviado)
        Me.gbEMail.Controls.Add(Me.CheckBox1)
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(10, 22)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(70, 20)
        Me.Label1.Text = "De"
        '
        'txtDe
        '
        Me.txtDe.Location = New System.Drawing.Point(85, 20)
        Me.txtDe.Name = "txtDe"
        Me.txtDe.Size = New System.Drawing.Size(300, 20)
        Me.txtDe.ReadOnly = True
        '
        'cmbDe
        '
        Me.cmbDe.Location = New System.Drawing.Point(395, 20)
        Me.cmbDe.Name = "cmbDe"
        Me.cmbDe.Size = New System.Drawing.Size(340, 21)
        Me.cmbDe.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(10, 48)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(70, 20)
        Me.Label2.Text = "Assunto"
        '
        'txtAssunto
        '
        Me.txtAssunto.Location = New System.Drawing.Point(85, 46)
        Me.txtAssunto.Name = "txtAssunto"
        Me.txtAssunto.Size = New System.Drawing.Size(300, 20)
        Me.txtAssunto.ReadOnly = True
        '
        'cmbAssunto
        '
        Me.cmbAssunto.Location = New System.Drawing.Point(395, 46)
        Me.cmbAssunto.Name = "cmbAssunto"
        Me.cmbAssunto.Size = New System.Drawing.Size(340, 21)
        Me.cmbAssunto.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(10, 74)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(70, 20)
        Me.Label3.Text = "Anexos"
        '
        'cmbFicheiros
        '
        Me.cmbFicheiros.Location = New System.Drawing.Point(85, 72)
        Me.cmbFicheiros.Name = "cmbFicheiros"
        Me.cmbFicheiros.Size = New System.Drawing.Size(300, 64)
        Me.cmbFicheiros.CheckOnClick = True
        '
        'chkGetAll
        '
        Me.chkGetAll.Location = New System.Drawing.Point(85, 140)
        Me.chkGetAll.Name = "chkGetAll"
        Me.chkGetAll.Size = New System.Drawing.Size(90, 20)
        Me.chkGetAll.Text = "Todos"
        '
        'chkUndoGetAll
        '
        Me.chkUndoGetAll.Location = New System.Drawing.Point(180, 140)
        Me.chkUndoGetAll.Name = "chkUndoGetAll"
        Me.chkUndoGetAll.Size = New System.Drawing.Size(90, 20)
        Me.chkUndoGetAll.Text = "Nenhum"
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(395, 74)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(70, 20)
        Me.Label4.Text = "Data"
        '
        'cmbData
        '
        Me.cmbData.Location = New System.Drawing.Point(470, 72)
        Me.cmbData.Name = "cmbData"
        Me.cmbData.Size = New System.Drawing.Size(265, 21)
        Me.cmbData.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        '
        'chkCorreioEnviado
        '
        Me.chkCorreioEnviado.Location = New System.Drawing.Point(395, 100)
        Me.chkCorreioEnviado.Name = "chkCorreioEnviado"
        Me.chkCorreioEnviado.Size = New System.Drawing.Size(160, 20)
        Me.chkCorreioEnviado.Text = "Correio enviado"
        '
        'CheckBox1
        '
        Me.CheckBox1.Location = New System.Drawing.Point(560, 100)
        Me.CheckBox1.Name = "CheckBox1"
        Me.CheckBox1.Size = New System.Drawing.Size(175, 20)
        Me.CheckBox1.Text = "Guardar o e-mail (.msg)"
        '
        'GroupBox1
        '
        Me.GroupBox1.Location = New System.Drawing.Point(8, 184)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(370, 130)
        Me.GroupBox1.Text = "Cliente / Pasta / Tarefa"
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.cmbClientes)
        Me.GroupBox1.Controls.Add(Me.cmbOrdenaClientes)
        Me.GroupBox1.Controls.Add(Me.cmdPesquisar)
        Me.GroupBox1.Controls.Add(Me.Label6)
        Me.GroupBox1.Controls.Add(Me.cmbPastas)
        Me.GroupBox1.Controls.Add(Me.cmbOrdenaPastas)
        Me.GroupBox1.Controls.Add(Me.cmdPesquisar2)
        Me.GroupBox1.Controls.Add(Me.Label7)
        Me.GroupBox1.Controls.Add(Me.cmbTarefas)
        Me.GroupBox1.Controls.Add(Me.butFindTarefas)
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(10, 24)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(60, 20)
        Me.Label5.Text = "Clientes"
        '
        'cmbClientes
        '
        Me.cmbClientes.Location = New System.Drawing.Point(75, 22)
        Me.cmbClientes.Name = "cmbClientes"
        Me.cmbClientes.Size = New System.Drawing.Size(180, 21)
        Me.cmbClientes.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        '
        'cmbOrdenaClientes
        '
        Me.cmbOrdenaClientes.Location = New System.Drawing.Point(260, 22)
        Me.cmbOrdenaClientes.Name = "cmbOrdenaClientes"
        Me.cmbOrdenaClientes.Size = New System.Drawing.Size(70, 21)
        Me.cmbOrdenaClientes.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        '
        'cmdPesquisar
        '
        Me.cmdPesquisar.Location = New System.Drawing.Point(335, 21)
        Me.cmdPesquisar.Name = "cmdPesquisar"
        Me.cmdPesquisar.Size = New System.Drawing.Size(28, 23)
        Me.cmdPesquisar.Text = "..."
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(10, 58)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(60, 20)
        Me.Label6.Text = "Pastas"
        '
        'cmbPastas
        '
        Me.cmbPastas.Location = New System.Drawing.Point(75, 56)
        Me.cmbPastas.Name = "cmbPastas"
        Me.cmbPastas.Size = New System.Drawing.Size(180, 21)
        Me.cmbPastas.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        '
        'cmbOrdenaPastas
        '
        Me.cmbOrdenaPastas.Location = New System.Drawing.Point(260, 56)
        Me.cmbOrdenaPastas.Name = "cmbOrdenaPastas"
        Me.cmbOrdenaPastas.Size = New System.Drawing.Size(70, 21)
        Me.cmbOrdenaPastas.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        '
        'cmdPesquisar2
        '
        Me.cmdPesquisar2.Location = New System.Drawing.Point(335, 55)
        Me.cmdPesquisar2.Name = "cmdPesquisar2"
        Me.cmdPesquisar2.Size = New System.Drawing.Size(28, 23)
        Me.cmdPesquisar2.Text = "..."
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(10, 92)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(60, 20)
        Me.Label7.Text = "Tarefas"
        '
        'cmbTarefas
        '
        Me.cmbTarefas.Location = New System.Drawing.Point(75, 90)
        Me.cmbTarefas.Name = "cmbTarefas"
        Me.cmbTarefas.Size = New System.Drawing.Size(255, 21)
        Me.cmbTarefas.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        '
        'butFindTarefas
        '
        Me.butFindTarefas.Location = New System.Drawing.Point(335, 89)
        Me.butFindTarefas.Name = "butFindTarefas"
        Me.butFindTarefas.Size = New System.Drawing.Size(28, 23)
        Me.butFindTarefas.Text = "..."
        '
        'GroupBox2
        '
        Me.GroupBox2.Location = New System.Drawing.Point(382, 184)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(370, 130)
        Me.GroupBox2.Text = "Parte contrária / Processo / Acto"
        Me.GroupBox2.Controls.Add(Me.LabvPCT)
        Me.GroupBox2.Controls.Add(Me.cmbPCT)
        Me.GroupBox2.Controls.Add(Me.cmbOrdenaPCT)
        Me.GroupBox2.Controls.Add(Me.cmdPesquisarPCT)
        Me.GroupBox2.Controls.Add(Me.Label8)
        Me.GroupBox2.Controls.Add(Me.cmbProcessos)
        Me.GroupBox2.Controls.Add(Me.cmbOrdenaProcessos)
        Me.GroupBox2.Controls.Add(Me.cmdPesquisar3)
        Me.GroupBox2.Controls.Add(Me.Label9)
        Me.GroupBox2.Controls.Add(Me.cmbActos)
        Me.GroupBox2.Controls.Add(Me.ButFindActos)
        '
        'LabvPCT
        '
        Me.LabvPCT.Location = New System.Drawing.Point(10, 24)
        Me.LabvPCT.Name = "LabvPCT"
        Me.LabvPCT.Size = New System.Drawing.Size(60, 20)
        Me.LabvPCT.Text = "P. contrária"
        '
        'cmbPCT
        '
        Me.cmbPCT.Location = New System.Drawing.Point(75, 22)
        Me.cmbPCT.Name = "cmbPCT"
        Me.cmbPCT.Size = New System.Drawing.Size(180, 21)
        Me.cmbPCT.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        '
        'cmbOrdenaPCT
        '
        Me.cmbOrdenaPCT.Location = New System.Drawing.Point(260, 22)
        Me.cmbOrdenaPCT.Name = "cmbOrdenaPCT"
        Me.cmbOrdenaPCT.Size = New System.Drawing.Size(70, 21)
        Me.cmbOrdenaPCT.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        '
        'cmdPesquisarPCT
        '
        Me.cmdPesquisarPCT.Location = New System.Drawing.Point(335, 21)
        Me.cmdPesquisarPCT.Name = "cmdPesquisarPCT"
        Me.cmdPesquisarPCT.Size = New System.Drawing.Size(28, 23)
        Me.cmdPesquisarPCT.Text = "..."
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(10, 58)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(60, 20)
        Me.Label8.Text = "Processos"
        '
        'cmbProcessos
        '
        Me.cmbProcessos.Location = New System.Drawing.Point(75, 56)
        Me.cmbProcessos.Name = "cmbProcessos"
        Me.cmbProcessos.Size = New System.Drawing.Size(180, 21)
        Me.cmbProcessos.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        '
        'cmbOrdenaProcessos
        '
        Me.cmbOrdenaProcessos.Location = New System.Drawing.Point(260, 56)
        Me.cmbOrdenaProcessos.Name = "cmbOrdenaProcessos"
        Me.cmbOrdenaProcessos.Size = New System.Drawing.Size(70, 21)
        Me.cmbOrdenaProcessos.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        '
        'cmdPesquisar3
        '
        Me.cmdPesquisar3.Location = New System.Drawing.Point(335, 55)
        Me.cmdPesquisar3.Name = "cmdPesquisar3"
        Me.cmdPesquisar3.Size = New System.Drawing.Size(28, 23)
        Me.cmdPesquisar3.Text = "..."
        '
        'Label9
        '
        Me.Label9.Location = New System.Drawing.Point(10, 92)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(60, 20)
        Me.Label9.Text = "Actos"
        '
        'cmbActos
        '
        Me.cmbActos.Location = New System.Drawing.Point(75, 90)
        Me.cmbActos.Name = "cmbActos"
        Me.cmbActos.Size = New System.Drawing.Size(255, 21)
        Me.cmbActos.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        '
        'ButFindActos
        '
        Me.ButFindActos.Location = New System.Drawing.Point(335, 89)
        Me.ButFindActos.Name = "ButFindActos"
        Me.ButFindActos.Size = New System.Drawing.Size(28, 23)
        Me.ButFindActos.Text = "..."
        '
        'Label10
        '
        Me.Label10.Location = New System.Drawing.Point(12, 326)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(50, 20)
        Me.Label10.Text = "Quem"
        '
        'CMBQuem
        '
        Me.CMBQuem.Location = New System.Drawing.Point(65, 324)
        Me.CMBQuem.Name = "CMBQuem"
        Me.CMBQuem.Size = New System.Drawing.Size(130, 21)
        Me.CMBQuem.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        '
        'CMBADV
        '
        Me.CMBADV.Location = New System.Drawing.Point(200, 324)
        Me.CMBADV.Name = "CMBADV"
        Me.CMBADV.Size = New System.Drawing.Size(180, 21)
        Me.CMBADV.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        '
        'BTNAtualizar
        '
        Me.BTNAtualizar.Location = New System.Drawing.Point(390, 322)
        Me.BTNAtualizar.Name = "BTNAtualizar"
        Me.BTNAtualizar.Size = New System.Drawing.Size(90, 25)
        Me.BTNAtualizar.Text = "Atualizar"
        '
        'cmdClassificar
        '
        Me.cmdClassificar.Location = New System.Drawing.Point(570, 322)
        Me.cmdClassificar.Name = "cmdClassificar"
        Me.cmdClassificar.Size = New System.Drawing.Size(90, 25)
        Me.cmdClassificar.Text = "Classificar"
        '
        'cmdCancelar
        '
        Me.cmdCancelar.Location = New System.Drawing.Point(665, 322)
        Me.cmdCancelar.Name = "cmdCancelar"
        Me.cmdCancelar.Size = New System.Drawing.Size(87, 25)
        Me.cmdCancelar.Text = "Cancelar"
        '
        'lblMilevex
        '
        Me.lblMilevex.Location = New System.Drawing.Point(12, 356)
        Me.lblMilevex.Name = "lblMilevex"
        Me.lblMilevex.Size = New System.Drawing.Size(300, 20)
        '
        'lblWho
        '
        Me.lblWho.Location = New System.Drawing.Point(382, 356)
        Me.lblWho.Name = "lblWho"
        Me.lblWho.Size = New System.Drawing.Size(370, 20)
        '
        'WinForm_ClassificarEmail
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(760, 382)
        Me.Controls.Add(Me.gbEMail)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.CMBQuem)
        Me.Controls.Add(Me.CMBADV)
        Me.Controls.Add(Me.BTNAtualizar)
        Me.Controls.Add(Me.cmdClassificar)
        Me.Controls.Add(Me.cmdCancelar)
        Me.Controls.Add(Me.lblMilevex)
        Me.Controls.Add(Me.lblWho)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.Name = "WinForm_ClassificarEmail"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "MileVex - Classificar Email"
        Me.gbEMail.ResumeLayout(False)
        Me.gbEMail.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
