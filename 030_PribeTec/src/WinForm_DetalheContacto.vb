' Shows the stored details of one contact as label and value rows in a grid. The form's title is
' used as the key to find the contact. Closing the form disposes it.
Imports MileVex.ValdeRia

Public Class WinForm_DetalheContacto
    Public Tabela As New DataTable("TabelaDados")
    Private Sub WinForm_DetalheContacto_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim DadosInicio As String = ""
        ' The caller must set the form's Text to the contact's myFileAs value before the form
        ' loads, because FormatGrid looks the contact up by that text.
        DadosInicio = Me.Text
        FormatGrid(DadosInicio)

        Principal.myVersion = " v" & Reflection.Assembly.GetExecutingAssembly().GetName().Version.Major & "." & Reflection.Assembly.GetExecutingAssembly().GetName().Version.Minor & "." & Reflection.Assembly.GetExecutingAssembly().GetName().Version.Build
        lblWho.Text = "MileVex Emails" & Principal.myVersion & "- Login [" & Trim(Principal.GetLoginUtilizador) & "]"
        lblWho.Refresh()
    End Sub
    Public Sub FormatGrid(ByVal Identifica As String)
        ' Both columns are given empty names. DataColumnCollection gives them default names when
        ' they are added, and every call to FormatGrid adds two more.
        Dim Coluna As DataColumn = New DataColumn("", GetType(String))
        Dim Coluna2 As DataColumn = New DataColumn("", GetType(String))
        On Error Resume Next

        Dim myLinha As DataRow
        Dim myColunas As DataColumnCollection

        myColunas = Tabela.Columns
        myColunas.Add(Coluna)
        myColunas.Add(Coluna2)
        myColunas = Nothing

        Tabela.Rows.Clear()

        ' Only the first contact whose myFileAs equals Identifica is shown. Its empty fields are
        ' skipped. If no contact matches, the grid binds to an empty table.
        For myIndex As Integer = 0 To UBound(Principal.myTmpContactos)
            With Principal.myTmpContactos(myIndex)
                If .myFileAs = Identifica Then
                    If .myEmail <> "" Then
                        myLinha = Tabela.NewRow
                        myLinha(0) = "1º Email"
                        myLinha(1) = .myEmail
                        Tabela.Rows.Add(myLinha)
                    End If
                    If .myEmail2 <> "" Then
                        myLinha = Tabela.NewRow
                        myLinha(0) = "2º Email"
                        myLinha(1) = .myEmail2
                        Tabela.Rows.Add(myLinha)
                    End If
                    If .myFirstName <> "" Then
                        myLinha = Tabela.NewRow
                        myLinha(0) = "Nome"
                        myLinha(1) = .myFirstName
                        Tabela.Rows.Add(myLinha)
                    End If
                    If .myLastName <> "" Then
                        myLinha = Tabela.NewRow
                        myLinha(0) = "Apelido"
                        myLinha(1) = .myLastName
                        Tabela.Rows.Add(myLinha)
                    End If
                    If .myMorada <> "" Then
                        myLinha = Tabela.NewRow
                        myLinha(0) = "Morada"
                        myLinha(1) = .myMorada
                        Tabela.Rows.Add(myLinha)
                    End If
                    If .myLocalidade <> "" Then
                        myLinha = Tabela.NewRow
                        myLinha(0) = "Localidade"
                        ' When a postal code is present, it goes before the locality, separated by
                        ' a space.
                        If .myCPostal <> "" Then
                            myLinha(1) = .myCPostal & " " & .myLocalidade
                        Else
                            myLinha(1) = .myLocalidade
                        End If
                        Tabela.Rows.Add(myLinha)
                    End If
                    Exit For
                End If
            End With
        Next

        With UltraGrid1
            .DataSource = Tabela
            .AccessibleRole = Windows.Forms.AccessibleRole.Table
        End With
    End Sub
    Private Sub cmdCancelar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancelar.Click
        ' Disposing the form also closes it.
        MyBase.Dispose()
    End Sub
End Class
