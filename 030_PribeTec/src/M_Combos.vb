''' <summary>
''' Combo helpers shared by the add-in's windows and 012's rule editor (Form_Regra).
''' </summary>
Public Module M_Combos

    ''' <summary>
    ''' Case-insensitive prefix match: "ab" matches an item "ABC - x". The first match wins, and -1
    ''' is returned when nothing matches or on an exception. An empty find matches the first item,
    ''' if there is one.
    ''' </summary>
    Public Function get_IdxFromCmbtxt( _
        ByRef ocmb As ComboBox, _
        ByVal find As String _
        ) As Integer
        Dim idx As Integer = -1
        Try
            find = UCase(find)
            For i As Integer = 0 To ocmb.Items.Count - 1
                If find = UCase(Mid$(ocmb.Items(i).ToString, 1, Len(find))) Then
                    idx = i
                    Exit For
                End If
                Application.DoEvents()
            Next
        Catch ex As Exception
            MsgBox(ex.ToString, MsgBoxStyle.Critical, "Atenção")
        End Try

        Return idx
    End Function

End Module
