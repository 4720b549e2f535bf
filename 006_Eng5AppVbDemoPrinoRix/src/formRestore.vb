' Shows the restore options as check boxes placed beside the main form and saves the user's
' choices. On load, the current flags are fetched from class_backup into option_info and copied
' onto the boxes. OK copies the boxes back into option_info and hands it to
' class_backup.restore_flag. Closing clears the form's registration and re-enables the main form's
' restore button.
Imports CYVADOR

Public Class formRestore
    ''' <summary>
    ''' The caller must set this before the form loads, because Load and FormClosing read its
    ''' position and its restore button.
    ''' </summary>
    Public fm As formMain = Nothing
    Private option_info As class_backup.T_RESTORE_OPTION = Nothing

    Private Sub formRestore_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' 親フォームの上部につける
        Me.Top = fm.Top
        ' 親フォームの右側につける
        Me.Left = fm.Left + fm.Width

        ' The flags must be fetched before display_flag runs, because display_flag reads the
        ' fields of option_info.
        Call class_backup.get_restore_flag(option_info)
        Call display_flag()

    End Sub

    ''' <summary>
    ''' This runs on every close, including through Return, so the main form's restore button is
    ''' re-enabled however the form is dismissed.
    ''' </summary>
    Private Sub formRestore_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        class_formid.fRestore = Nothing

        fm.btnRestore.Enabled = True

        ' class_form_info.vb内にあるclassを初期化する関数
        class_form_info.reset_form_info(class_form_info.FX_RESTORE)
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Call set_flag()
        ' OK does not close the form. If the user leaves through Return without pressing OK,
        ' class_backup.restore_flag stays unchanged.
        class_backup.restore_flag = option_info
    End Sub

    Private Sub btnReturn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnReturn.Click
        Call Me.Close()
    End Sub

    Private Sub display_flag()
        ' Only a stored value of 1 checks a box. A value of 0, or any other value, leaves it
        ' unchecked.
        If (option_info.EC_flag = 1) Then
            ckbEC.Checked = True
        Else
            ckbEC.Checked = False
        End If

        If (option_info.SV_flag = 1) Then
            ckbSV.Checked = True
        Else
            ckbSV.Checked = False
        End If

        If (option_info.DV_flag = 1) Then
            ckbDV.Checked = True
        Else
            ckbDV.Checked = False
        End If

        If (option_info.RP_flag = 1) Then
            ckbRP.Checked = True
        Else
            ckbRP.Checked = False
        End If

        If (option_info.CE_flag = 1) Then
            ckbCE.Checked = True
        Else
            ckbCE.Checked = False
        End If

        If (option_info.PP_flag = 1) Then
            ckbPP.Checked = True
        Else
            ckbPP.Checked = False
        End If

        If (option_info.FPP_flag = 1) Then
            ckbFPP.Checked = True
        Else
            ckbFPP.Checked = False
        End If

        If (option_info.RCP_flag = 1) Then
            ckbRCP.Checked = True
        Else
            ckbRCP.Checked = False
        End If

        If (option_info.PRJ_flag = 1) Then
            ckbPRJ.Checked = True
        Else
            ckbPRJ.Checked = False
        End If

        If (option_info.CJ_flag = 1) Then
            ckbCJ.Checked = True
        Else
            ckbCJ.Checked = False
        End If

        If (option_info.CAR_flag = 1) Then
            ckbCAR.Checked = True
        Else
            ckbCAR.Checked = False
        End If

        If (option_info.SUBST_flag = 1) Then
            ckbSUBST.Checked = True
        Else
            ckbSUBST.Checked = False
        End If
    End Sub

    Private Sub set_flag()
        ' ck_cb writes back only 1 or 0, so a field that held 2 becomes 0 after OK.
        option_info.EC_flag = ck_cb(ckbEC)
        option_info.SV_flag = ck_cb(ckbSV)
        option_info.DV_flag = ck_cb(ckbDV)
        option_info.RP_flag = ck_cb(ckbRP)
        option_info.CE_flag = ck_cb(ckbCE)

        option_info.PP_flag = ck_cb(ckbPP)
        option_info.FPP_flag = ck_cb(ckbFPP)
        option_info.RCP_flag = ck_cb(ckbRCP)
        option_info.PRJ_flag = ck_cb(ckbPRJ)
        option_info.CJ_flag = ck_cb(ckbCJ)

        option_info.CAR_flag = ck_cb(ckbCAR)
        option_info.SUBST_flag = ck_cb(ckbSUBST)
    End Sub

    ''' <summary>
    ''' Maps a checked box to 1 and an unchecked one to 0, the encoding that display_flag reads
    ''' back.
    ''' </summary>
    Private Function ck_cb(ByVal box As CheckBox) As Integer
        If (box.Checked = True) Then
            Return 1
        Else
            Return 0
        End If
    End Function
End Class
