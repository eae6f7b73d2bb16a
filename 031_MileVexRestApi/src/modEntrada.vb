''' <summary>
''' Program entry point that fills shared public fields from positional command-line arguments and
''' then runs Form_InterfaceMileVex, whose handlers read those fields. Arguments 1–5 set
''' myDocumentType, myNIFemissor, myIDDocument, myUserAuthentication and myPwdAuthentication.
''' Arguments 6–10 set PP.DataSource, Database, UserName, Password and FolderPath. With no
''' arguments, fixed values are assigned instead and the same form runs.
''' </summary>
Module modEntrada
    Public myDocumentType As String
    Public myNIFemissor As String
    Public myUserAuthentication As String
    Public myPwdAuthentication As String
    Public myIDDocument As Long

    Sub Main(args As String())

        Dim i As Integer
        Application.EnableVisualStyles()
        Application.SetCompatibleTextRenderingDefault(False)

        If args.Length > 0 Then

            i = 0
            ' Positions are fixed, so passing only three arguments leaves the user, the password
            ' and PP values 6–10 unassigned.
            For Each s As String In args
                i += 1
                If i = 1 Then myDocumentType = s
                If i = 2 Then myNIFemissor = s
                ' CLng converts the third argument, so it must be numeric for the document ID.
                If i = 3 Then myIDDocument = CLng(s)
                If i = 4 Then myUserAuthentication = s
                If i = 5 Then myPwdAuthentication = s

                'Dados Definições MileVex
                If i = 6 Then PP.DataSource = s
                If i = 7 Then PP.Database = s
                If i = 8 Then PP.UserName = s
                If i = 9 Then PP.Password = s
                If i = 10 Then PP.FolderPath = s
                ' PP.IntegratedSecurity is set True whatever the arguments are, and the
                ' fixed-value branch does the same.
                PP.IntegratedSecurity = True
            Next

            Application.Run(New Form_InterfaceMileVex())

        Else

            myDocumentType = "CREDIT_NOTE"
            myIDDocument = 202400002
            myNIFemissor = "5000000000"
            myUserAuthentication = "suporte@sandbox.example"
            myPwdAuthentication = "<SANDBOX_PASSWORD>"

            PP.DataSource = "devpc.example\SQL2022"
            PP.Database = "MILEVEX_TESTES"
            PP.UserName = "sa"
            PP.Password = "<DB_PASSWORD>"
            PP.FolderPath = "D:\Program Files (x86)\MileVex\"
            PP.IntegratedSecurity = True

            Application.Run(New Form_InterfaceMileVex())

        End If

    End Sub

End Module
