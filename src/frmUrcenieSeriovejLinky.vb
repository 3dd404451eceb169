''' <summary>
''' Shows a modal dialog where the user picks or types a serial port name, and returns that name.
''' Ukaz stores the initial name and prompt, shows the dialog, and returns whatever mvarPortName
''' holds once the dialog closes. A timer polls the system's serial port names and refreshes the
''' port list; ports that appear after the first refresh are also listed separately as new. Because
''' each refresh clears mvarPortName and only the OK handler sets it again, closing the dialog any
''' other way returns an empty string.
''' </summary>
Public Class frmUrcenieSeriovejLinky
    Dim mvarPortName As String
    Dim mvarPrompt As String
    Private Sub Me_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

        LokalizujOkno(Me, ToolTip1)

        AcceptButton = btnOk
        CancelButton = btnCancel

        txtNazovKomunikacnejLinky.Text = mvarPortName
        lblPrompt.Text = mvarPrompt

        ' Runs the first refresh at once, so the lists are filled before the first timer interval
        ' passes.
        timEnableDisable_Tick(timEnableDisable, New System.EventArgs)
    End Sub
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub
    Private Sub timEnableDisable_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles timEnableDisable.Tick
        Dim aktualneOTVORENEPorty = (From ii As String In My.Computer.Ports.SerialPortNames
                                     Order By ii Ascending)
        Dim zoznamPortov = From itm As Object In lstZoznamPortov.Items
                           Select CStr(itm)

        ' While the timer is disabled, the comparison is skipped and the lists are always rebuilt;
        ' this is how the first call from Load behaves. Otherwise the refresh stops early when
        ' both sorted lists match item by item, for example COM1,COM3 against COM1,COM3.
        If timEnableDisable.Enabled = False Then
        ElseIf aktualneOTVORENEPorty.Count = zoznamPortov.Count Then
            For i = 0 To aktualneOTVORENEPorty.Count - 1
                If aktualneOTVORENEPorty(i) <> zoznamPortov(i) Then GoTo pokracuj
            Next i
            Exit Sub
        End If
pokracuj:

        ' After a change such as COM1,COM3 becoming COM1,COM3,COM4, only COM4 is shown as new.
        ' This must run before lstZoznamPortov is cleared, because zoznamPortov is a deferred
        ' query over its items.
        If timEnableDisable.Enabled = True Then
            'PODARILO SA ZISTIT AKY JE NOVY PORT V DOSTUPNYCH POROCH
            Dim aktualneNoveOTVORENEPorty = From ii As String In aktualneOTVORENEPorty
                                            Where zoznamPortov.Contains(ii) = False
            lstNoveKomunikacneLinky.Items.Clear()
            For Each itmNew In aktualneNoveOTVORENEPorty
                lstNoveKomunikacneLinky.Items.Add(itmNew)
            Next itmNew
        End If
        'ZMENA V DOSTUPNYCH POROCH ukazuje novy point list do controlky cez kt to zada user
        lstZoznamPortov.Items.Clear()
        For Each itm In aktualneOTVORENEPorty
            lstZoznamPortov.Items.Add(itm)
        Next itm
        ' Enabling the timer here is what marks later refreshes as able to detect new ports.
        timEnableDisable.Enabled = True

        mvarPortName = ""
    End Sub
    Public Function Ukaz(ByVal portName As String, ByVal prompt As String) As String
        mvarPortName = portName
        mvarPrompt = prompt
        ShowDialog()
        Return mvarPortName
    End Function
    Private Sub lstZoznamPortov_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstZoznamPortov.DoubleClick
        If IsNothing(lstZoznamPortov.SelectedItem) Then Exit Sub
        txtNazovKomunikacnejLinky.Text = CStr(lstZoznamPortov.SelectedItem)
    End Sub
    Private Sub lstNoveKomunikacneLinky_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstNoveKomunikacneLinky.DoubleClick
        If IsNothing(lstNoveKomunikacneLinky.SelectedItem) Then Exit Sub
        txtNazovKomunikacnejLinky.Text = CStr(lstNoveKomunikacneLinky.SelectedItem)
    End Sub
    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        Dim noveMeno = txtNazovKomunikacnejLinky.Text.Trim()
        If String.IsNullOrEmpty(noveMeno) Then
            txtNazovKomunikacnejLinky.Focus()
            MsgBox(Preloz("Zadajte názov sériovej linky"), MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly)
            Exit Sub
        End If
        ' The match ignores case, but the name is returned exactly as typed, after trimming.
        Dim najdenyPort = (From itm As Object In lstZoznamPortov.Items
                           Where CStr(itm).ToLower = noveMeno.ToLower).FirstOrDefault
        If IsNothing(najdenyPort) Then
            Dim odpoved = MsgBox(Preloz("Zadaný názov sériovej linky nie je v zozname. Pokračovať?"),  _
                        MsgBoxStyle.YesNoCancel + MsgBoxStyle.Exclamation + MsgBoxStyle.DefaultButton2)
            ' No is the default button, and both No and Cancel keep the dialog open. Only Yes
            ' accepts a name that is not in the list.
            If odpoved <> MsgBoxResult.Yes Then
                txtNazovKomunikacnejLinky.Focus()
                Exit Sub
            End If
        End If
        mvarPortName = noveMeno
        Me.Close()
    End Sub

End Class
