Imports MileVex.JGWFLib


Public Class clsDocuments
    ''' <summary>
    ''' Initializes the documents.
    ''' </summary>
    ''' <param name="extID_UTILIZADOR">The ext unique identifier utilizador.</param>
    ''' <param name="isAdmin">if set to <c>true</c> [is admin].</param>
    Public Sub InitDocuments(extID_UTILIZADOR As Long, isAdmin As Boolean)
        ' If settings fail to load, INTEGRATEDSECURITY keeps its previous value.
        If MileVex.JGWFLib.M_Main.Fill_ProgramProperties Then
            INTEGRATEDSECURITY = Get_IntegratedSecurity()
        End If
        isPARTNER_SENIOR_ADMIN = isAdmin
        theStartupID_UTILIZA = extID_UTILIZADOR

        Try
            Using documents = New Form_Documentos
                documents.ShowDialog()
                ' ShowDialog does not dispose the form when closed, so it is released at the end of this block.
            End Using
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation)
        End Try

    End Sub

    Public Sub EndDocuments()

    End Sub

End Class
