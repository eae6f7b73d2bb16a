' Opens a postal-code picker form. The caller first sets the paths, the user data and any optional
' preselection (district, municipality, filter), then calls Go_CPostais. That method loads three
' tables through the DAL while a splash screen steps a six-stage progress bar. It then fills the
' district and municipality combos behind a blank leading entry, preselects entries by name, runs
' a search when a filter is given, and shows the form modally. Errors are written to the log
' instead of being raised, so callers get an empty string or Nothing back.
Imports System.Data
Imports System.Data.SqlClient


Public Class ClsMain
    '------------------------------

    '--Propriedades publicas
    Public Property FilesDBPath() As String
        Get
            ' Passed to the DAL as its DBPath at the start of Go_CPostais, so it must be set
            ' before that call.
            Return pv_FilesDBPath
        End Get
        Set(ByVal value As String)
            pv_FilesDBPath = value
        End Set
    End Property

    ''' <summary>
    ''' Go_CPostais uses this only to set AllowDrop on the form's caption label.
    ''' </summary>
    Public Property UserAdmin() As Boolean
        Get
            Return pv_UserAdmin
        End Get
        Set(ByVal value As Boolean)
            pv_UserAdmin = value
        End Set
    End Property

    ''' <summary>
    ''' IdUser, UserName and LogFilePath are copied into the DAL before any table loads; they are
    ''' read when Go_CPostais starts.
    ''' </summary>
    Public Property IdUser() As Long
        Get
            Return pv_IdUser
        End Get
        Set(ByVal value As Long)
            pv_IdUser = value
        End Set
    End Property

    Public Property UserName() As String
        Get
            Return pv_UserName
        End Get
        Set(ByVal value As String)
            pv_UserName = value
        End Set
    End Property

    '--------------

    Public Property Distrito() As String
        Get
            ' Matched without regard to case against column 1 of the district table; with no match
            ' no district is selected and the municipality fill is skipped.
            Return pv_Distrito
        End Get
        Set(ByVal value As String)
            pv_Distrito = value
        End Set
    End Property

    Public Property Concelho() As String
        Get
            ' Compared without regard to case with column 2 of the municipality table, then
            ' selected in the combo by exact text.
            Return pv_Concelho
        End Get
        Set(ByVal value As String)
            pv_Concelho = value
        End Set
    End Property

    Public Property FiltroCP() As String
        Get
            ' Copied into the form's filter box; a non-empty value runs Go_FindRecords before the
            ' form is shown.
            Return pv_FiltroCP
        End Get
        Set(ByVal value As String)
            pv_FiltroCP = value
        End Set
    End Property

    '--------------
    Public Property RemotePath() As String
        Get
            Return pv_RemotePath
        End Get
        Set(ByVal value As String)
            pv_RemotePath = value
        End Set
    End Property

    '--------------
    Public Property LogFilePath() As String
        Get
            Return pv_LogFilePath
        End Get
        Set(ByVal value As String)
            pv_LogFilePath = value
        End Set
    End Property

    '--------------
    Public ReadOnly Property CODPOSTAL() As String
        Get
            Return pv_CODPOSTAL
        End Get
    End Property
    Public ReadOnly Property MORADA() As String
        Get
            Return pv_MORADA
        End Get
    End Property
    Public ReadOnly Property CLIENTE() As String
        Get
            Return pv_CLIENTE
        End Get
    End Property
    Public ReadOnly Property LOCALIDADE() As String
        Get
            Return pv_LOCALIDADE
        End Get
    End Property

    '--------------

    '--Métodos publicos
    Public Function Go_CPostais() As String
        '-- resultado - String
        '...............................................     
        '--declaração de variaveis
        Dim Resultado As String
        ' Declared without New so the outer Finally can test for Nothing when the form's
        ' constructor throws.
        Dim obj_UI_CPostal As Util.CPostal.frmMain
        ' Resultado is assigned only here, so the function returns an empty string on every path.
        Resultado = ""

        ' Created before the inner Try so its Finally can release the splash screen and the DAL on
        ' success and on failure.
        Dim obj_SplashScreen As New Util.SplashScreen.ClsMain
        Dim obj_CCPostal_DAL As New Util.CPostal.DAL.clsUtilCPostalDAL
        Try
            '.................................................................
            '--ABRIR UI

            obj_UI_CPostal = New frmMain

            Try
                obj_UI_CPostal.LabCaption.AllowDrop = pv_UserAdmin
                '==================
                obj_CCPostal_DAL.LogFilePath = pv_LogFilePath
                obj_CCPostal_DAL.UserName = pv_UserName
                obj_CCPostal_DAL.IdUser = pv_IdUser
                obj_CCPostal_DAL.DBPath = pv_FilesDBPath

                obj_SplashScreen.Caption = ""
                obj_SplashScreen.LabTitle = "A processar informação"
                obj_SplashScreen.LabSubTitle = "Aguarde um momento..."
                ' The main bar has six stages: three table loads, filling the combos, the filter
                ' search and a final wait; ProgBarVal_Main walks from 1 to 6 below.
                obj_SplashScreen.ProgBarMax_Main = 6

                obj_SplashScreen.ProgBarVal_Main = 0
                obj_SplashScreen.ProgBarVal_SubMain = 0
                ' The splash screen is shown before any load; later changes to its labels or bars
                ' appear only after Go_RefreshForm.
                obj_SplashScreen.Go_SplashScreen()


                '--Get Distritos
                '-------------------------------
                obj_SplashScreen.LabTitle = "A processar informação (Distritos)"
                obj_SplashScreen.ProgBarVal_Main = 1
                ' Each load resets ProgBarVal_SubMain to 0 and hands the splash screen to the DAL,
                ' so the sub bar restarts for each table.
                obj_SplashScreen.ProgBarVal_SubMain = 0
                obj_SplashScreen.Go_RefreshForm()
                dtDistritos = obj_CCPostal_DAL.Get_DB2DataTable_Distritos(obj_SplashScreen)


                '--Get Concelhos
                '-------------------------------
                obj_SplashScreen.LabTitle = "A processar informação (Concelhos)"
                obj_SplashScreen.ProgBarVal_Main = 2
                obj_SplashScreen.ProgBarVal_SubMain = 0
                obj_SplashScreen.Go_RefreshForm()
                dtConcelhos = obj_CCPostal_DAL.Get_DB2DataTable_Concelhos(obj_SplashScreen)

                '--Get Codigos Postais
                '-------------------------------
                obj_SplashScreen.LabTitle = "A processar informação (Códigos Postais)"
                obj_SplashScreen.ProgBarVal_Main = 3
                obj_SplashScreen.ProgBarVal_SubMain = 0
                obj_SplashScreen.Go_RefreshForm()
                dtCodigosPostais = obj_CCPostal_DAL.Get_DB2DataTable_CodigosPostais(obj_SplashScreen)

                obj_SplashScreen.LabSubTitle = "A popular dados..."
                obj_SplashScreen.ProgBarVal_Main = 4
                obj_SplashScreen.ProgBarVal_SubMain = 0
                obj_SplashScreen.Go_RefreshForm()

                '--Limpar combos
                obj_UI_CPostal.cmbDistritos.Items.Clear()
                obj_UI_CPostal.cmbConcelhos.Items.Clear()
                obj_UI_CPostal.lstCodigosPostais.Items.Clear()

                '--Item distrito
                '-------------------
                Dim o_Item As New Util.CPostal.clsItem
                ' Holds the combo index of the district to preselect; 0 means no match, because
                ' index 0 is the blank entry.
                Dim lngDistritoIndex As Long = 0

                '--Espaço extra
                o_Item.DisplayText = String.Empty
                ' The blank entry takes index 0, so table row i lands at combo index i + 1; for
                ' example the row at lngLoop = 2 sits at index 3.
                o_Item.ItemData = "00"
                obj_UI_CPostal.cmbDistritos.Items.Add(o_Item)

                '--popular combo distritos
                For lngLoop As Integer = 0 To dtDistritos.Rows.Count - 1

                    '--limpar variaveis
                    o_Item = New Util.CPostal.clsItem

                    '--obter dados
                    o_Item.DisplayText = dtDistritos.Rows(lngLoop).Item(1)
                    ' Column 0 supplies the stored value and column 1 the shown name.
                    o_Item.ItemData = dtDistritos.Rows(lngLoop).Item(0)

                    '--update combo
                    obj_UI_CPostal.cmbDistritos.Items.Add(o_Item)

                    '--obter indice caso exista 
                    If UCase(pv_Distrito) = UCase(dtDistritos.Rows(lngLoop).Item(1)) Then
                        ' The loop does not exit on a match, so when two rows share a name the
                        ' later row's index is kept.
                        lngDistritoIndex = lngLoop + 1
                    End If

                    ' Sleep(0) gives up the rest of the time slice on each row; it does not
                    ' process window messages.
                    System.Threading.Thread.Sleep(0)
                Next

                '--atribuir indice
                If lngDistritoIndex > 0 Then
                    ' Municipalities are filled from the selected district only when a district
                    ' matched.
                    obj_UI_CPostal.cmbDistritos.SelectedIndex = lngDistritoIndex

                    Call Go_FillCmbConcelhosFromDistritos(obj_UI_CPostal.cmbConcelhos, obj_UI_CPostal.cmbDistritos)
                End If

                '--item concelho
                '--Espaço extra
                lngDistritoIndex = 0
                o_Item = New Util.CPostal.clsItem
                o_Item.DisplayText = String.Empty
                o_Item.ItemData = "00"
                obj_UI_CPostal.cmbConcelhos.Items.Add(o_Item)

                '--popular combo concelhos
                For lngLoop As Integer = 0 To dtConcelhos.Rows.Count - 1

                    '--obter indice caso exista 
                    ' Column 2 holds the name (DD, CC, DESIG).
                    If UCase(pv_Concelho) = UCase(dtConcelhos.Rows(lngLoop).Item(2)) Then
                        ' Stops at the first matching name, because only the fact of a match
                        ' matters; the combo itself is searched afterwards.
                        lngDistritoIndex = lngLoop + 1
                        Exit For
                    End If

                    System.Threading.Thread.Sleep(0)
                Next
                ' The combo holds only the district's municipalities, so the match is found there by name.
                If lngDistritoIndex > 0 Then obj_UI_CPostal.cmbConcelhos.SelectedIndex = obj_UI_CPostal.cmbConcelhos.FindStringExact(pv_Concelho)

                '-------------------------
                obj_UI_CPostal.txtFiltro.Text = pv_FiltroCP

                '-------------------------
                '--procurar por CP caso definido
                obj_SplashScreen.LabSubTitle = "Procurar Código Postal......"
                obj_SplashScreen.ProgBarVal_Main = 5
                obj_SplashScreen.ProgBarVal_SubMain = 0
                obj_SplashScreen.Go_RefreshForm()
                ' The search runs while the splash screen is still up and receives it so it can
                ' report progress.
                If obj_UI_CPostal.txtFiltro.Text <> "" Then
                    obj_UI_CPostal.Go_FindRecords(obj_SplashScreen)
                End If

                '-------------------------
                obj_SplashScreen.LabSubTitle = "Aguarde um momento......"
                obj_SplashScreen.ProgBarVal_Main = 6
                obj_SplashScreen.ProgBarVal_SubMain = 0
                obj_SplashScreen.Go_RefreshForm()

            Catch exErro As Exception
                '----------------------
                Writelog_AA(exErro.ToString, Util.Log.clsMain.eLogtype.Erro, Util.Log.clsMain.eRegShowLogInfo.RegistarLog)

            Finally

                ' Disposed in Finally, so the splash screen is closed before the picker opens even
                ' after a load error.
                obj_SplashScreen.Dispose()
                obj_SplashScreen = Nothing


                ' The DAL reference is only cleared; no Dispose call is made on it.
                obj_CCPostal_DAL = Nothing

            End Try
            ' The picker is shown only here, modally: under Mono a form shown, hidden and then
            ' shown with ShowDialog comes up disabled.
            obj_UI_CPostal.Visible = False
            ' Blocks until the user closes the form; it also runs after a logged load error, so
            ' the form may open with partly filled lists.
            obj_UI_CPostal.ShowDialog()

        Catch exErro As Exception
            '----------------------
            Writelog_AA(exErro.ToString, Util.Log.clsMain.eLogtype.Erro, Util.Log.clsMain.eRegShowLogInfo.RegistarLog)

        Finally
            ' The Nothing test covers the case where the form's constructor threw before the
            ' assignment.
            If obj_UI_CPostal IsNot Nothing Then
                obj_UI_CPostal.Dispose()
            End If
            obj_UI_CPostal = Nothing
        End Try

        '--retornar
        Return Resultado
    End Function

    '---devolve array para ser filtrado em interface ...
    Public Function Get_Distritos2Array() As String(,)

        '--declaração de variaveis
        Dim Resultado_Arr As String(,)
        ' Stays Nothing when the helper throws, so callers must check for Nothing before indexing
        ' the two-dimensional array.
        Resultado_Arr = Nothing

        Try


            '--obter array Distritos
            Resultado_Arr = Get_DataTable2Array_Distritos()


        Catch exErro As Exception
            '----------------------
            Writelog_AA(exErro.ToString, Util.Log.clsMain.eLogtype.Erro, Util.Log.clsMain.eRegShowLogInfo.RegistarLog)
        End Try

        '--retornar
        Return Resultado_Arr

    End Function

    '---devolve array para ser filtrado em interface ...
    Public Function Get_Concelho2Array(ByVal Distrito As String) As String(,)

        '--declaração de variaveis
        Dim Resultado_Arr As String(,)
        Resultado_Arr = Nothing

        ' Distrito is passed to the helper unchanged; on error the exception is logged and Nothing
        ' is returned.
        Try
            '--obter array Concelhos
            Resultado_Arr = Get_DataTable2Array_Concelhos(Distrito)

        Catch exErro As Exception
            '----------------------
            Writelog_AA(exErro.ToString, Util.Log.clsMain.eLogtype.Erro, Util.Log.clsMain.eRegShowLogInfo.RegistarLog)

        End Try

        '--retornar
        Return Resultado_Arr

    End Function

#Region "'Construtores"
    '--Construtor
    Public Sub New()
        ' Starts with empty tables and empty preselection strings, so Go_CPostais can run without
        ' any setup of district, municipality or filter.
        Try
            '---                                
            dtDistritos = New DataTable
            dtConcelhos = New DataTable
            dtCodigosPostais = New DataTable
            pv_Distrito = ""
            pv_Concelho = ""
            pv_FiltroCP = ""
        Catch exErro As Exception
            '----------------------
            Writelog_AA(exErro.ToString, Util.Log.clsMain.eLogtype.Erro, Util.Log.clsMain.eRegShowLogInfo.RegistarLog)

        End Try
    End Sub
#End Region

End Class
