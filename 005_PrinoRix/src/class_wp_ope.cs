/*
 * Starts and stops three workers, WpLoad, WpProc and WpUnload, which share WP state kept in
 * DshWpInfo. start_WP resets that state and the main form's lamps, and creates the monitor form on
 * first use. It then switches control and access mode on, starts each worker, and posts a load
 * request to begin the sequence. stop_WP stops each worker, posts a stop request per attribute,
 * and waits until all three active flags read zero. The static fields keep the workers and the
 * monitor form between a start and the following stop.
 */
namespace PrinoRix
{
    using System;
    using System.Windows.Forms;

    using CYVADOR;
    using System.Threading;

    class class_wp_ope
    {
        public static WpLoad f_WpLoad = null;
        public static WpProc f_WpProc = null;
        public static WpUnload f_WpUnload = null;
        public static formMonitor f_monitor = null;
        /// <summary>
        /// Window handle of the monitor form, captured when the form is created.
        /// </summary>
        public static IntPtr h_monitor = System.IntPtr.Zero;

        public static void start_WP(formMain fm)
        {
            IntPtr handle = fm.Handle;
            DshWpInfo.init_WP_state();
            // SendMessage is synchronous, so the main form has handled each lamp message before
            // the next step runs.
            WinAPI.SendMessage(handle, wm_msg.WM_load_lamp, 0, 0);
            WinAPI.SendMessage(handle, wm_msg.WM_proc_lamp, 0, 0);
            WinAPI.SendMessage(handle, wm_msg.WM_unload_lamp, 0, 0);
            DshWpInfo.reset_end_reservation();

            DshWpInfo.set_monitor_state(100);
            // The monitor form is created only once; later starts reuse it, since nothing here
            // sets f_monitor back to null.
            if (f_monitor == null)
            {
                f_monitor = new formMonitor();
                h_monitor = f_monitor.Handle;
                fm.set_form_prop(f_monitor);

                f_monitor.Show(fm);
                class_form_info.set_form_info(class_form_info.FX_WP, f_monitor);
            }
            // Sends messages to f_monitor.Handle, so it must run after the block above has made
            // sure the monitor exists.
            init_control_access();

            f_WpLoad = new WpLoad();
            f_WpLoad.start_load();

            f_WpProc = new WpProc();
            f_WpProc.start_proc();

            f_WpUnload = new WpUnload();
            f_WpUnload.start_unload();

            Thread.Sleep(10);
            // The load request is sent only after all three workers have been started.
            DshWpInfo.send_wp_msg(DshWpInfo.ATTR_LOAD, DshWpInfo.REQ_LOAD, 0, 0, IntPtr.Zero, IntPtr.Zero);
        }

        private static void init_control_access()
        {
            // The value 1 is written to the DshWpInfo mode, to the M_SV value ids, and to the
            // monitor window, keeping the three in step.
            int on_off = 1;

            DshWpInfo.set_control_mode(on_off);
            EngAPI.M_SV.set_value(8235u, on_off);
            WinAPI.SendMessage(f_monitor.Handle, wm_msg.WM_control, on_off, 0);

            on_off = 1;
            DshWpInfo.set_access_mode(on_off);
            EngAPI.M_SV.set_value(8221u, on_off);
            DshWpInfo.set_access_mode(on_off);
            EngAPI.M_SV.set_value(8222u, on_off);

            WinAPI.SendMessage(f_monitor.Handle, wm_msg.WM_access, on_off, 0);
        }


        public static void stop_WP(formMain fm)
        {
            // Only f_WpLoad is checked; start_WP creates all three workers together, so proc and
            // unload are taken to be set whenever load is.
            if (f_WpLoad != null)
            {
                f_WpLoad.stop_load();
                f_WpProc.stop_proc();
                f_WpUnload.stop_unload();
                DshWpInfo.send_wp_msg(DshWpInfo.ATTR_LOAD, DshWpInfo.REQ_STOP, 0, 0, IntPtr.Zero, IntPtr.Zero);
                DshWpInfo.send_wp_msg(DshWpInfo.ATTR_PROC, DshWpInfo.REQ_STOP, 0, 0, IntPtr.Zero, IntPtr.Zero);
                DshWpInfo.send_wp_msg(DshWpInfo.ATTR_UNLOAD, DshWpInfo.REQ_STOP, 0, 0, IntPtr.Zero, IntPtr.Zero);
                // Each worker ends after the step it is in, which may still write the shared WP state:
                // a start made before they end would have its state overwritten. Their window messages
                // are handled meanwhile.
                while (WpLoad.active_flag + WpProc.active_flag + WpUnload.active_flag != 0)
                {
                    Application.DoEvents();
                    Thread.Sleep(10);
                }
            }
        }
    }
}
