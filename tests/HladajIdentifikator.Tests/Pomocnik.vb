Imports System.IO
Imports System.Reflection

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' What the tests share: the program's folder, which holds frmMain's ini file, and waiting while
''' the windows' messages are pumped.
''' </summary>
Friend Module Pomocnik

    Public ReadOnly AdresarProgramu As String = Path.GetDirectoryName(GetType(frmMain).Assembly.Location)

    Public Sub ZapisIni(ParamArray riadky() As String)
        File.WriteAllLines(Path.Combine(AdresarProgramu, "HladajIdentifikator.ini"), riadky)
    End Sub

    Public Function Pockaj(podmienka As Func(Of Boolean), Optional milisekundy As Integer = 5000) As Boolean
        Dim stopky As Stopwatch = Stopwatch.StartNew
        While Not podmienka() AndAlso stopky.ElapsedMilliseconds < milisekundy
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        End While
        Return podmienka()
    End Function

    ''' <summary>The text of Mono's message box, Nothing for any other window.</summary>
    Public Function TextSpravy(okno As Form) As String
        Dim pole As FieldInfo = okno.GetType.GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
        Return If(pole Is Nothing, Nothing, CStr(pole.GetValue(okno)))
    End Function

End Module

''' <summary>
''' Hands each modal window that opens while it lives to the test's action, once, after the
''' window's own event in progress has ended, so that no dialog waits for a hand.
''' </summary>
Friend Class StrazcaOkien
    Implements IDisposable

    Private WithEvents _casovac As New Timer With {.Interval = 50}
    Private ReadOnly _akcia As Action(Of Form)
    Public ReadOnly Okna As New List(Of Form)
    Public ReadOnly Spravy As New List(Of String)

    Public Sub New(akcia As Action(Of Form))
        _akcia = akcia
        _casovac.Start()
    End Sub

    Private Sub _casovac_Tick(sender As Object, e As EventArgs) Handles _casovac.Tick
        For Each okno As Form In Application.OpenForms.Cast(Of Form).ToList
            If okno.Modal AndAlso okno.Visible AndAlso Not Okna.Contains(okno) Then
                Okna.Add(okno)
                Dim sprava As String = TextSpravy(okno)
                If sprava IsNot Nothing Then Spravy.Add(sprava)
                okno.BeginInvoke(_akcia, okno)
            End If
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        _casovac.Dispose()
    End Sub

End Class
