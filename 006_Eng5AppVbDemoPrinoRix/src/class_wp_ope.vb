' Starts and stops three workers, WpLoad, WpProc and WpUnload, driven from the main form. start_WP
' resets shared DshWpInfo state, clears the three lamps on the main form, opens one monitor form
' kept in shared fields, sets control and access mode, then creates and starts the workers and
' triggers the loader. stop_WP stops all three workers and sends a stop request to each stage.
Imports CyvaDor5
Imports Eng5AppVbDemo

Class class_wp_ope
    Public Shared f_WpLoad As WpLoad
    Public Shared f_WpProc As WpProc
    Public Shared f_WpUnload As WpUnload

    Public Shared f_monitor As formMonitor = Nothing
    Public Shared h_monitor As IntPtr = IntPtr.Zero

    Public Shared sub start_WP(fm as formMain)
        Dim h As IntPtr

        h = fm.Handle

        Call DshWpInfo.init_WP_state()
        Call WinAPI.SendMessage(h, wm_msg.WM_load_lamp, 0, 0)
        Call WinAPI.SendMessage(h, wm_msg.WM_proc_lamp, 0, 0)
        Call WinAPI.SendMessage(h, wm_msg.WM_unload_lamp, 0, 0)

        Call DshWpInfo.reset_end_reservation()
        Call DshWpInfo.set_monitor_state(100)


        ' The monitor form is created once and reused on later starts, and its handle is kept in
        ' h_monitor.
        if f_monitor Is Nothing then
            f_monitor = new formMonitor
            h_monitor = f_monitor.Handle

            fm.set_form_prop(f_monitor)
            f_monitor.Show(fm)
            class_form_info.set_form_info(class_form_info.FX_WP, f_monitor)
        End if

        ' This must come after the monitor is created, because init_control_access sends messages
        ' to f_monitor.Handle.
        Call init_control_access()


        f_WpLoad = new WpLoad
        f_WpLoad.start_load()

        f_WpProc = new WpProc
        f_WpProc.start_proc()

        f_WpUnload = new WpUnload
        f_WpUnload.start_unload()

        System.Threading.Thread.Sleep(10)

        ' A load request is posted before the loader's trigEvent is set. Only the loader is
        ' triggered here.
        Call DshWpInfo.send_wp_msg(DshWpInfo.ATTR_LOAD, DshWpInfo.REQ_LOAD, 0, 0, IntPtr.Zero, IntPtr.Zero)
        f_WpLoad.trigEvent.Set()

    End sub

    Private Shared sub init_control_access()
        dim access_id as integer

        access_id = 1
        Call DshWpInfo.set_control_mode(access_id)
        ' The same access_id goes to the engine value and to the monitor form, so both hold the
        ' same mode.
        Call CYVADOR.EngAPI.M_SV.set_value(8235UI, access_id)
        Call WinAPI.SendMessage(f_monitor.Handle, DshWpInfo.WM_SET_CTLMODE, access_id, 0)

        access_id = 1
        Call DshWpInfo.set_access_mode(access_id)
        Call CYVADOR.EngAPI.M_SV.set_value(8221UI, access_id)
        Call DshWpInfo.set_access_mode(access_id)
        Call CYVADOR.EngAPI.M_SV.set_value(8222UI, access_id)
        Call WinAPI.SendMessage(f_monitor.Handle, DshWpInfo.WM_SET_ACCESSMODE, access_id, 0)
    End Sub


    Public Shared sub stop_WP(fm as formMain)

        ' Only f_WpLoad is tested. start_WP always assigns all three workers together.
        If f_WpLoad Is Nothing = False Then
            Call f_WpLoad.stop_load()
            Call f_WpProc.stop_proc()
            Call f_WpUnload.stop_unload()

            Call DshWpInfo.send_wp_msg(DshWpInfo.ATTR_LOAD, DshWpInfo.REQ_STOP, 0, 0, IntPtr.Zero, IntPtr.Zero)
            Call DshWpInfo.send_wp_msg(DshWpInfo.ATTR_PROC, DshWpInfo.REQ_STOP, 0, 0, IntPtr.Zero, IntPtr.Zero)
            Call DshWpInfo.send_wp_msg(DshWpInfo.ATTR_UNLOAD, DshWpInfo.REQ_STOP, 0, 0, IntPtr.Zero, IntPtr.Zero)
        End if
    End Sub

End Class
