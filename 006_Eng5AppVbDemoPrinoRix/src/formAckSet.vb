''' <summary>
''' Holds a shared table of SECS reply codes, one per message, and lets the user pick each code from
''' a combo box. On load the table is read from ack_list.txt, or filled with defaults if the file is
''' missing, and then copied into the combos. Set copies the combos back into the table, Default
''' resets the combos and applies them at once, and closing writes the table to the file. Other code
''' reads an entry through get_ack_data, and restore_ack_list is shared so the table can be filled
''' without this form.
''' </summary>
Public Class formAckSet
    ''' <summary>
    ''' Each constant is both an index into ack_list and the line number, counted from zero, in
    ''' ack_list.txt, so renumbering one shifts the meaning of lines in files saved earlier.
    ''' </summary>
    Public Const ACK_S1F15 As Integer = 0
    Public Const ACK_S1F17 As Integer = 1
    Public Const ACK_S2F23 As Integer = 2
    Public Const ACK_S2F41 As Integer = 3
    Public Const ACK_S2F43 As Integer = 4
    Public Const ACK_S2F45 As Integer = 5
    Public Const ACK_S2F49 As Integer = 6
    Public Const ACK_S3F17 As Integer = 7
    Public Const ACK_S3F23 As Integer = 8
    Public Const ACK_S3F25 As Integer = 9
    Public Const ACK_S3F27 As Integer = 10
    Public Const ACK_S7F1 As Integer = 11
    Public Const ACK_S7F3 As Integer = 12
    Public Const ACK_S7F23 As Integer = 13
    Public Const ACK_S10F3 As Integer = 14
    Public Const ACK_S10F5 As Integer = 15
    Public Const ACK_S14F9 As Integer = 16
    Public Const ACK_S14F11 As Integer = 17
    Public Const ACK_S15F3 As Integer = 18
    Public Const ACK_S15F5 As Integer = 19
    Public Const ACK_S15F13 As Integer = 20
    Public Const ACK_S16F5 As Integer = 21
    Public Const ACK_S16F11 As Integer = 22
    Public Const ACK_S16F15 As Integer = 23
    Public Const ACK_S16F17 As Integer = 24
    Public Const ACK_S16F27 As Integer = 25
    Public Const ACK_S3F35 As Integer = 26
    Public Const ACK_S14F19 As Integer = 27
    Public Const ACK_S14F21 As Integer = 28

    ''' <summary>
    ''' Has 32 slots (0 to 31), but only 0 to ACK_S14F21 (28) are set, saved or loaded, so slots 29
    ''' to 31 stay 0.
    ''' </summary>
    Private Shared ack_list(31) As Integer

    Private Sub formAckSet_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Me.Top = 0
        ' Docks the form at the top of the screen, just right of the main form.
        Me.Left = formMain.fm.Left + formMain.fm.Width
        ' The table must be filled before set_restore_data copies it into the combos.
        restore_ack_list()
        set_restore_data()
    End Sub

    Private Sub btnDefault_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnDefault.Click
        ' Only changes the combos, so btnSet_Click is needed to copy them into ack_list.
        set_default()

        ' 即時設定 
        btnSet_Click(sender, e)
    End Sub

    Private Sub btnQuit_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnQuit.Click
        Me.Close()
    End Sub

    Private Sub formAckSet_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles MyBase.FormClosing
        ' Each close, including through Quit, rewrites the file, so saving needs no separate
        ' button.
        save_ack_list()
        formMain.fm.btnAck.Enabled = True
        class_form_info.reset_form_info(class_form_info.FX_ACKSET)
    End Sub

    ''' <summary>
    ''' Stores each SelectedIndex as the reply code, so the combo item order defines the code
    ''' values; a combo with nothing selected stores -1.
    ''' </summary>
    Private Sub btnSet_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSet.Click
        '1次
        ack_list(ACK_S1F15) = cbS1F15.SelectedIndex
        ack_list(ACK_S1F17) = cbS1F17.SelectedIndex

        '2次
        ack_list(ACK_S2F23) = cbS2F23.SelectedIndex
        ack_list(ACK_S2F41) = cbS2F41.SelectedIndex
        ack_list(ACK_S2F43) = cbS2F43.SelectedIndex
        ack_list(ACK_S2F45) = cbS2F45.SelectedIndex
        ack_list(ACK_S2F49) = cbS2F49.SelectedIndex

        '3次
        ack_list(ACK_S3F17) = cbS3F17.SelectedIndex
        ack_list(ACK_S3F23) = cbS3F23.SelectedIndex
        ack_list(ACK_S3F25) = cbS3F25.SelectedIndex
        ack_list(ACK_S3F27) = cbS3F27.SelectedIndex
        ack_list(ACK_S3F35) = cbS3F35.SelectedIndex

        '7次
        ack_list(ACK_S7F1) = cbS7F1.SelectedIndex
        ack_list(ACK_S7F3) = cbS7F3.SelectedIndex
        ack_list(ACK_S7F23) = cbS7F23.SelectedIndex

        '10次
        ack_list(ACK_S10F3) = cbS10F3.SelectedIndex
        ack_list(ACK_S10F5) = cbS10F5.SelectedIndex

        '14次
        ack_list(ACK_S14F9) = cbS14F9.SelectedIndex
        ack_list(ACK_S14F11) = cbS14F11.SelectedIndex
        ack_list(ACK_S14F19) = cbS14F19.SelectedIndex
        ack_list(ACK_S14F21) = cbS14F21.SelectedIndex

        '15次
        ack_list(ACK_S15F3) = cbS15F3.SelectedIndex
        ack_list(ACK_S15F5) = cbS15F5.SelectedIndex
        ack_list(ACK_S15F13) = cbS15F13.SelectedIndex

        '16次
        ack_list(ACK_S16F5) = cbS16F5.SelectedIndex
        ack_list(ACK_S16F11) = cbS16F11.SelectedIndex
        ack_list(ACK_S16F15) = cbS16F15.SelectedIndex
        ack_list(ACK_S16F17) = cbS16F17.SelectedIndex
        ack_list(ACK_S16F27) = cbS16F27.SelectedIndex
    End Sub

    Private Sub set_default()
        '1次
        cbS1F15.SelectedIndex = 0
        cbS1F17.SelectedIndex = 0

        '2次
        cbS2F23.SelectedIndex = 0
        cbS2F41.SelectedIndex = 0
        cbS2F43.SelectedIndex = 0
        cbS2F45.SelectedIndex = 0
        cbS2F49.SelectedIndex = 0

        '3次
        cbS3F17.SelectedIndex = 0
        cbS3F23.SelectedIndex = 0
        cbS3F25.SelectedIndex = 0
        cbS3F27.SelectedIndex = 0
        cbS3F35.SelectedIndex = 0

        '7次
        cbS7F1.SelectedIndex = 0
        cbS7F3.SelectedIndex = 0
        cbS7F23.SelectedIndex = 0

        '10次
        cbS10F3.SelectedIndex = 0
        cbS10F5.SelectedIndex = 0

        '14次
        cbS14F9.SelectedIndex = 0
        cbS14F11.SelectedIndex = 0
        cbS14F19.SelectedIndex = 0
        cbS14F21.SelectedIndex = 0

        '15次
        cbS15F3.SelectedIndex = 0
        cbS15F5.SelectedIndex = 0
        cbS15F13.SelectedIndex = 0

        '16次
        cbS16F5.SelectedIndex = 1
        cbS16F11.SelectedIndex = 1
        cbS16F15.SelectedIndex = 1
        cbS16F17.SelectedIndex = 1
        cbS16F27.SelectedIndex = 1
    End Sub

    ''' <summary>
    ''' Does no range check, so an index outside 0 to 31 throws IndexOutOfRangeException.
    ''' </summary>
    Public Shared Function get_ack_data(ByVal index As Integer) As Integer
        Return ack_list(index)
    End Function

    Private Sub save_ack_list()
        Dim i As Integer
        Dim sw As System.IO.StreamWriter

        ' Uses a relative path, so the file lives in the current working directory, and CreateText
        ' overwrites any earlier file.
        sw = System.IO.File.CreateText("ack_list.txt")

        ' Writes 29 lines, one decimal integer per line, because ACK_S14F21 is the highest
        ' constant, not the last one declared.
        For i = 0 To ACK_S14F21
            sw.WriteLine(ack_list(i).ToString)
        Next

        sw.Close()
    End Sub

    Public Shared Sub restore_ack_list()
        Dim i As Integer
        Dim sr As System.IO.StreamReader
        Dim str As String

        ' With no file, every entry gets the same defaults as set_default, so the first run
        ' matches the Default button.
        If System.IO.File.Exists("ack_list.txt") = False Then
            '===ファイルが存在しない時
            For i = 0 To ACK_S14F21
                ack_list(i) = 0
            Next

            ack_list(ACK_S16F5) = 1
            ack_list(ACK_S16F11) = 1
            ack_list(ACK_S16F15) = 1
            ack_list(ACK_S16F17) = 1
            ack_list(ACK_S16F27) = 1
            Exit Sub
        End If

        '===ファイルが存在する時
        sr = New System.IO.StreamReader("ack_list.txt")
        Try
            For i = 0 To ACK_S14F21
                ' If the file has fewer lines, ReadLine returns Nothing and Convert.ToInt32 turns
                ' it into 0, so missing entries become 0.
                str = sr.ReadLine
                ' A non-numeric line throws FormatException, which leaves earlier entries already
                ' loaded and later ones unchanged.
                ack_list(i) = Convert.ToInt32(str)
            Next
        Finally
            ' Closes the reader even when a conversion fails, so the file is not left open.
            sr.Close()
        End Try
    End Sub

    Private Sub set_restore_data()
        '1次
        cbS1F15.SelectedIndex = ack_list(ACK_S1F15)
        cbS1F17.SelectedIndex = ack_list(ACK_S1F17)

        '2次
        cbS2F23.SelectedIndex = ack_list(ACK_S2F23)
        cbS2F41.SelectedIndex = ack_list(ACK_S2F41)
        cbS2F43.SelectedIndex = ack_list(ACK_S2F43)
        cbS2F45.SelectedIndex = ack_list(ACK_S2F45)
        cbS2F49.SelectedIndex = ack_list(ACK_S2F49)

        '3次
        cbS3F17.SelectedIndex = ack_list(ACK_S3F17)
        cbS3F23.SelectedIndex = ack_list(ACK_S3F23)
        cbS3F25.SelectedIndex = ack_list(ACK_S3F25)
        cbS3F27.SelectedIndex = ack_list(ACK_S3F27)
        cbS3F35.SelectedIndex = ack_list(ACK_S3F35)

        '7次
        cbS7F1.SelectedIndex = ack_list(ACK_S7F1)
        cbS7F3.SelectedIndex = ack_list(ACK_S7F3)
        cbS7F23.SelectedIndex = ack_list(ACK_S7F23)

        '10次
        cbS10F3.SelectedIndex = ack_list(ACK_S10F3)
        cbS10F5.SelectedIndex = ack_list(ACK_S10F5)

        '14次
        cbS14F9.SelectedIndex = ack_list(ACK_S14F9)
        cbS14F11.SelectedIndex = ack_list(ACK_S14F11)
        cbS14F19.SelectedIndex = ack_list(ACK_S14F19)
        cbS14F21.SelectedIndex = ack_list(ACK_S14F21)

        '15次
        cbS15F3.SelectedIndex = ack_list(ACK_S15F3)
        cbS15F5.SelectedIndex = ack_list(ACK_S15F5)
        cbS15F13.SelectedIndex = ack_list(ACK_S15F13)

        '16次
        cbS16F5.SelectedIndex = ack_list(ACK_S16F5)
        cbS16F11.SelectedIndex = ack_list(ACK_S16F11)
        cbS16F15.SelectedIndex = ack_list(ACK_S16F15)
        cbS16F17.SelectedIndex = ack_list(ACK_S16F17)
        cbS16F27.SelectedIndex = ack_list(ACK_S16F27)
    End Sub

End Class
