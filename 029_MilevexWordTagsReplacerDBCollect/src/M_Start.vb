''' <summary>Start of the settings program: the program properties first, which Form_Main_Load reads.</summary>
Module M_Start

    Sub Main()
        Application.EnableVisualStyles()
        Fill_ProgramProperties()
        Application.Run(New Form_Main)
    End Sub

End Module
