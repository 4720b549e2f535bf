''' <summary>
''' Runs one backup-file check in CYVADOR.EngAPI, chosen by x, and writes the result to formMain's
''' log. x = 0 checks everything under the backup folder and logs its own result, adding the failing
''' file name when the result is negative. x = 1 to 11 each check one category and are logged
''' through disp_check_result under the caller's bkup_file_name label.
''' </summary>
Class class_ExamineBackupFile
    Shared Sub ExamineBackupFile(ByVal fm As formMain, ByVal x As Integer, ByVal bkup_file_name As String)
        ' Passed to every check but printed only on the x = 0 path, and only when its result is
        ' below 0.
        Dim err_file_name As String = "                                  "
        Dim folder As String = "\CyvaDor5\backup0"
        Dim ei As Integer = 0
        Dim f As Integer = 0

        Select Case x
            Case 0
                ei = CYVADOR.EngAPI.check_backup_all(folder, f, err_file_name)
                fm.OutLog(" Backup File Check Result = " & ei.ToString)
                If ei < 0 Then fm.OutLog("   error_x backup file = " & err_file_name)
            Case 1
                ei = CYVADOR.EngAPI.check_backup_EC(err_file_name)
            Case 2
                ei = CYVADOR.EngAPI.check_backup_SV(err_file_name)
            Case 3
                ei = CYVADOR.EngAPI.check_backup_DV(err_file_name)
            Case 4
                ei = CYVADOR.EngAPI.check_backup_RP(err_file_name)
            Case 5
                ei = CYVADOR.EngAPI.check_backup_CE(err_file_name)
            Case 6
                ei = CYVADOR.EngAPI.check_backup_PP(err_file_name)
            Case 7
                ei = CYVADOR.EngAPI.check_backup_RCP(err_file_name)
            Case 8
                ei = CYVADOR.EngAPI.check_backup_CAR(err_file_name)
            Case 9
                ei = CYVADOR.EngAPI.check_backup_SUBST(err_file_name)
            Case 10
                ei = CYVADOR.EngAPI.check_backup_PRJ(err_file_name)
            Case 11
                ei = CYVADOR.EngAPI.check_backup_CJ(err_file_name)
        End Select

        ' Any x outside 0 to 11 runs no check yet still logs a result of 0.
        If x <> 0 Then disp_check_result(fm, x, ei, bkup_file_name)

    End Sub

    Private Shared Sub disp_check_result(ByVal fm As formMain, ByVal x As Integer, ByVal ei As Integer, ByVal bkup_file_name As String)
        fm.OutLog("")
        fm.OutLog("  check_backup_" & bkup_file_name & "  : result = " & ei.ToString)
    End Sub
End Class
