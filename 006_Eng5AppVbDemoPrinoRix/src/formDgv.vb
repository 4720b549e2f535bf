' Shows one of seven tables in a grid, chosen by x_dgv, and keeps it refreshed on a timer. On load
' the form reads that table's timer state and interval from a text file, then builds the matching
' class_dgv_* helper, which fills dgvx. It starts the timer only if the restored state is on.
' Timer ticks and the Refresh menu both call back into that helper. A new interval arrives through
' window message 3018. On closing, the form saves the timer settings and may notify its caller
' with message 3009. The grid can also be exported to HTML.
Imports DshDgvLib
Imports System.IO

Partial Public Class formDgv
    Public Shared CLM_HEADER_BACK_COLOR As System.Drawing.Color = Color.FromArgb(0, 255, 0)
    Public Shared CLM_HEADER_FORE_COLOR As System.Drawing.Color = Color.FromArgb(0, 0, 0)
    Public Shared CLM0_BACK_COLOR As System.Drawing.Color = Color.FromArgb(235, 235, 235)
    ''' <summary>
    ''' Base names of the per-table settings files, indexed by the XDGV_* constants, so their order
    ''' must match; for example x_dgv 2 reads and writes timer_dv.txt under fm.BASE_DIR.
    ''' </summary>
    Private Shared TIMER_FILE_TAB() As String = _
    {"timer_ec", "timer_sv", "timer_dv", "timer_v", "timer_ce", "timer_rp", "timer_al"}

    Private fm As formMain
    ''' <summary>
    ''' Table selectors; each value indexes TIMER_FILE_TAB and html_name and picks the helper built
    ''' in create_dgv_class.
    ''' </summary>
    Public Const XDGV_EC = 0
    Public Const XDGV_SV = 1
    Public Const XDGV_DV = 2
    Public Const XDGV_V = 3
    Public Const XDGV_CE = 4
    Public Const XDGV_RP = 5
    Public Const XDGV_AL = 6

    ''' <summary>
    ''' Refresh period in seconds; timer1 needs milliseconds, so every assignment to its Interval
    ''' multiplies by 1000 (3 gives 3000).
    ''' </summary>
    Dim time_interval As Integer = 3
    Public f_caller As Form = Nothing
    ''' <summary>
    ''' When 0, closing the form sends message 3009 to f_caller, which must then hold a form.
    ''' </summary>
    Public close_flag As Integer = 0

    Public x_dgv As Integer = 0
    ''' <summary>
    ''' Only the field that matches x_dgv is ever assigned, and refresh_dgv calls that same field.
    ''' </summary>
    Dim class_dgv_ec As class_dgv_v = Nothing
    Dim class_dgv_sv As class_dgv_v = Nothing
    Dim class_dgv_dv As class_dgv_v = Nothing
    Dim class_dgv_v As class_dgv_v = Nothing
    Dim class_dgv_ce As class_dgv_CE = Nothing
    Dim class_dgv_rp As class_dgv_Report = Nothing
    Dim class_dgv_al As class_dgv_Alarm = Nothing

    Public Sub New()

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加します。

    End Sub
    ''' <summary>
    ''' Must be called before the form loads, because Load uses x_dgv to pick the settings file and
    ''' the helper; the valid range is 0 to 6.
    ''' </summary>
    Public Sub set_XDGV(x As Integer)
        Me.x_dgv = x
    End Sub
    Public Function get_dgv() As DataGridView
        Return dgvx
    End Function

    ''' <summary>
    ''' The timer stays off while the helper is built and the grid is first filled. At the end it is
    ''' enabled only if the restored state left menuTimerOn disabled, which means the timer was on.
    ''' </summary>
    Private Sub formDgv_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        fm = formMain.fm
        Me.Top = 20
        Me.Left = 40
        Me.Icon = fm.Icon
        set_timer_menu_onoff(False)
        restore_refresh_timer()
        create_dgv_class()
        timer1.Interval = (time_interval * 1000)
        timer1.Enabled = False
        If menuTimerOn.Enabled = False Then
            timer1.Enabled = True
        End If

    End Sub

    ''' <summary>
    ''' The timer settings are saved on every close, whether or not the caller is notified.
    ''' </summary>
    Private Sub formDgv_FormClosing(sender As System.Object, e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        If Me.close_flag = 0 Then
            WinAPI.SendMessage(f_caller.Handle, 3009, 0, 0)
        End If
        save_refresh_timer()
    End Sub

    Private Sub menuExit_Click(sender As System.Object, e As System.EventArgs) Handles menuExit.Click
        Me.Close()
    End Sub

    Private Sub mrenuRefresh_Click(sender As System.Object, e As System.EventArgs) Handles mrenuRefresh.Click
        refresh_dgv()
    End Sub
    ''' <summary>
    ''' Creates the helper for the selected table and fills the grid at once; a value outside the
    ''' seven cases creates nothing.
    ''' </summary>
    Private Sub create_dgv_class()
        Select Case x_dgv
            Case XDGV_EC
                class_dgv_ec = New class_dgv_v(f_caller, Me, dgvx, x_dgv)
                class_dgv_ec.show_data()
            Case XDGV_SV
                class_dgv_sv = New class_dgv_v(Me.f_caller, Me, Me.dgvx, Me.x_dgv)
                class_dgv_sv.show_data()
            Case XDGV_DV
                class_dgv_dv = New class_dgv_v(Me.f_caller, Me, Me.dgvx, Me.x_dgv)
                class_dgv_dv.show_data()
            Case XDGV_V
                Me.class_dgv_v = New class_dgv_v(Me.f_caller, Me, Me.dgvx, Me.x_dgv)
                Me.class_dgv_v.show_data()
            Case XDGV_CE
                class_dgv_ce = New class_dgv_CE(Me.f_caller, Me, Me.dgvx, Me.x_dgv)
                class_dgv_ce.show_data()
            Case XDGV_RP
                class_dgv_rp = New class_dgv_Report(Me.f_caller, Me, Me.dgvx, Me.x_dgv)
                class_dgv_rp.show_data()
            Case XDGV_AL
                class_dgv_al = New class_dgv_Alarm(Me.f_caller, Me, Me.dgvx, Me.x_dgv)
                class_dgv_al.show_data()
        End Select

    End Sub
    ''' <summary>
    ''' Relies on create_dgv_class having run for the same x_dgv, since only that helper field is
    ''' set.
    ''' </summary>
    Private Sub refresh_dgv()
        Select Case x_dgv
            Case XDGV_EC
                class_dgv_ec.refresh_dgv()
            Case XDGV_SV
                class_dgv_sv.refresh_dgv()
            Case XDGV_DV
                class_dgv_dv.refresh_dgv()
            Case XDGV_V
                Me.class_dgv_v.refresh_dgv()
            Case XDGV_CE
                class_dgv_ce.refresh_dgv()
            Case XDGV_RP
                class_dgv_rp.refresh_dgv()
            Case XDGV_AL
                class_dgv_al.refresh_dgv()
        End Select

    End Sub
    ''' <summary>
    ''' The dialog gets the current interval and this form's handle; the new interval is taken in
    ''' WndProc from message 3018, not from the dialog's return.
    ''' </summary>
    Private Sub menuTimerInterval_Click(sender As System.Object, e As System.EventArgs) Handles menuTimerInterval.Click
        Dim dlg As New formTimerValue()

        dlg.cur_time_value = time_interval
        dlg.f_h = Me.Handle
        dlg.ShowDialog()
    End Sub

    <System.Security.Permissions.PermissionSet(System.Security.Permissions.SecurityAction.Demand, Name:="FullTrust")> _
    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        ' Message 3018 carries seconds in WParam and changes the running timer at once; for
        ' example WParam 5 gives a 5000 ms period. Every message still reaches the base handler.
        Select Case m.Msg
            Case 3018
                time_interval = CType(m.WParam, Integer)
                timer1.Interval = (time_interval * 1000)
        End Select
        MyBase.WndProc(m)
    End Sub

    Private Sub timer1_Tick(sender As System.Object, e As System.EventArgs) Handles timer1.Tick
        refresh_dgv()

    End Sub

    Private Sub menuTimerOn_Click(sender As System.Object, e As System.EventArgs) Handles menuTimerOn.Click
        set_timer_menu_onoff(True)
    End Sub

    Private Sub menuTimerOff_Click(sender As System.Object, e As System.EventArgs) Handles menuTimerOff.Click
        set_timer_menu_onoff(False)
    End Sub
    ''' <summary>
    ''' The first line turns the timer on only when it is exactly "ON"; anything else turns it off.
    ''' The second line is the interval, which falls back to 3 if it is not a number or lies outside
    ''' 1 to 10; "12" gives 3, so 3000 ms. A missing file or an empty first line leaves the
    ''' defaults.
    ''' </summary>
    Private Sub restore_refresh_timer()
        Dim ftime As String = fm.BASE_DIR & "\" & TIMER_FILE_TAB(x_dgv) & ".txt"

        If System.IO.File.Exists(ftime) Then
            Dim reader As New StreamReader(ftime)
            Dim buf As String
            Dim td As Integer
            buf = reader.ReadLine()
            If buf IsNot Nothing Then
                If buf = "ON" Then
                    set_timer_menu_onoff(True)

                Else
                    set_timer_menu_onoff(False)

                End If
                buf = reader.ReadLine()
                If buf IsNot Nothing Then
                    If Not Integer.TryParse(buf, td) OrElse td < 1 OrElse 10 < td Then
                        td = 3
                    End If
                    timer1.Interval = (td * 1000)
                    time_interval = td

                End If
            End If
            reader.Close()

        End If
    End Sub
    ''' <summary>
    ''' Overwrites the file in the two-line format restore_refresh_timer reads; a disabled On menu
    ''' means the timer is running, so it writes "ON".
    ''' </summary>
    Private Sub save_refresh_timer()
        Dim ftime As String = fm.BASE_DIR & "\" & TIMER_FILE_TAB(x_dgv) & ".txt"
        Dim writer As New StreamWriter(ftime)
        Dim buf As String
        buf = "ON"
        If menuTimerOn.Enabled Then
            buf = "OFF"
        End If
        writer.WriteLine(buf)
        writer.WriteLine(time_interval.ToString())
        writer.Close()

    End Sub
    ''' <summary>
    ''' The menu state doubles as the timer's recorded state: On is disabled exactly while the timer
    ''' runs, and both Load and save_refresh_timer read it back.
    ''' </summary>
    Private Sub set_timer_menu_onoff(ByVal f As Boolean)
        menuTimerOn.Enabled = Not f
        menuTimerOff.Enabled = f
        timer1.Enabled = f

    End Sub

    ''' <summary>
    ''' Builds a default name from html_name, so x_dgv 2 gives DVVAL_info.html, and a header text
    ''' whose title, date label and timestamp are separated by Chr(0).
    ''' </summary>
    Private Sub menuHtml_Click(sender As System.Object, e As System.EventArgs) Handles menuHtml.Click
        Dim dt As DateTime = DateTime.Now
        Dim datestr As String = dt.ToString("yyyy/MM/dd-HH:mm:ss")
        Dim fname As String = html_name(x_dgv) & "_info.html"
        Dim msg As String = html_name(x_dgv) & " - 情報一覧表" & Chr(0) _
            & "日付" & Chr(0) & datestr
        fname = DshDgvHtml.InputHtmFileName(fname)
        ' An empty name ends the export without writing or showing a file.
        If fname = "" Then Return

        DshDgvHtml.MakeHtmlFile(dgvx, fname, msg)
        DshDgvHtml.ShowHtml(fname)

    End Sub
    ''' <summary>
    ''' Display names in the same order as the XDGV_* constants, indexed by x_dgv.
    ''' </summary>
    Dim html_name() As String = {"EC", "SV", "DVVAL", "V", "CE", "Report", "Alarm"}
    Dim SV() As String
    Dim DVVAL() As String
    Dim V() As String
    Dim CE() As String
    Dim Report() As String
    Dim Alarm() As String


End Class
