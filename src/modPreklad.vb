''' <summary>
''' Translation of the texts shown to the user. No translation data ships with the program, so
''' each text is shown as written.
''' </summary>
Public Module modPreklad

    Public Function Preloz(ByVal text As String) As String
        Return text
    End Function

    ''' <summary>
    ''' Passes the window's caption, the text of each control (nested controls too) and each
    ''' control's tooltip through Preloz.
    ''' </summary>
    Public Sub LokalizujOkno(ByVal okno As Form, ByVal toolTip As ToolTip)
        okno.Text = Preloz(okno.Text)
        LokalizujOvladacie(okno.Controls, toolTip)
    End Sub

    Private Sub LokalizujOvladacie(ByVal ovladacie As Control.ControlCollection, ByVal toolTip As ToolTip)
        For Each ovladac As Control In ovladacie
            ovladac.Text = Preloz(ovladac.Text)
            If Not IsNothing(toolTip) Then toolTip.SetToolTip(ovladac, Preloz(toolTip.GetToolTip(ovladac)))
            LokalizujOvladacie(ovladac.Controls, toolTip)
        Next
    End Sub

End Module
