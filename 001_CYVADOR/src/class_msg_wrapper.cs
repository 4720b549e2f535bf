using System;
using System.Collections.Generic;
using System.Runtime.InteropServices;
using System.Text;

namespace CYVADOR
{
    //##22\210_主要構成\1500_資源管理\0200_EngAPIクラス仕様.txt
    //HOST <- EQP S7 送信API
    public class class_SendS7F25
    {
        /// Function   : S7F25送信要求（イベントファイル取得要求）
        /// Syntax     : public int SendS7F25(string fppid, IntPtr save_ptr)
        /// \brief     : FPP名に対応するイベントレポートのレシピ内容送信要求
        /// \param     : ファイル名  fppid
        /// \param     : セーブポインタ save_ptr
        //
        public int SendS7F25(string fppid, IntPtr save_ptr)
        {
            // This overload passes save_ptr straight through. callback_S7F25 reads it as
            // TS7F25_save and frees it with PRILAVEL_Malloc, so it must be laid out that way and
            // must not be freed by the caller after a successful send. If encoding fails, save_ptr
            // is left untouched.
            DSHMSG smsg = new DSHMSG();
            int err = class_S7F25.EncodeS7F25(ref smsg, fppid);
            if (err < 0)
                return -1;
            err = SendS7F25_go(ref smsg, save_ptr);
            return err;
        }
        /// Function   : S7F25送信要求（イベントファイル取得要求）
        /// Syntax     : public int SendS7F25(string fppid, class_CALLBACK.callback_S7F26 callback, uint upara)
        /// \brief     : FPP名に対応するイベントレポートのレシピ内容送信要求
        /// \param     : ファイル名  fppid  
        /// \param     : コールバック　callback
        /// \param     : コールバック　upara
        /// \par       : 備考
        /// \retval    : 実行コード　実行コード  -1 失敗  0 成功 
        //
        public int SendS7F25(string fppid, class_CALLBACK.callback_S7F26 callback, uint upara)
        {
            DSHMSG smsg = new DSHMSG();

            // ＳＥＣＳコードを作成
            int err = class_S7F25.EncodeS7F25(ref smsg, fppid);
            if (err < 0)
                return -1;

            // コールバック情報登録
            class_struct.TS7F25_save sdata_tmp = new class_struct.TS7F25_save();

            sdata_tmp.callback_app = callback;
            sdata_tmp.upara = upara;

            IntPtr save_ptr = PRILAVEL_Malloc.AllocMem(Marshal.SizeOf(sdata_tmp), (int)CMES_DSHMEM.DSHMEM_SEND_SIREC);
            Marshal.StructureToPtr(sdata_tmp, save_ptr, false);

            // 送信実行
            err = SendS7F25_go(ref smsg, save_ptr);

            // エラー時
            if (err < 0)
                PRILAVEL_Malloc.FreeMemory(save_ptr);

            return err;

        }
        /// Function   : S7F25送信処理
        /// Syntax     : public int SendS7F25_go(ref DSHMSG smsg, IntPtr save_ptr)
        /// \brief     : 送信実行
        /// \param     : パラメータ  smsg     送信メッセージ
        /// \param     : パラメータ   save_ptr　セーブポインタ
        /// \par       : 備考
        /// \retval    : 実行コード　実行コード  -1 失敗  0 成功 
        //
        public int SendS7F25_go(ref DSHMSG smsg, IntPtr save_ptr)
        {
            int err = MsgSendReq.send_req(ref smsg, IntPtr.Zero, 10, cback_S7F25, save_ptr);

            // S7F25送信情報を解放
            HSMS_LIB.free_DSHMSG(ref smsg);

            return err;
        }

        // コールバック
        static class_CALLBACK.callback_send_rsp cback_S7F25 = new class_CALLBACK.callback_send_rsp(callback_S7F25);
        /// Function   : S7F25送信コールバック
        /// Syntax     : private static int callback_S7F25(ref DSHMSG rmsg, int end_status, IntPtr save_ptr)
        /// \brief     : S7F25送信コールバック
        /// \param     : パラメータ  rmsg      返信メッセージ
        /// \param     : パラメータ  end_status  処理状態
        /// \param     : パラメータ  save_ptr
        /// \par       : 備考
        /// \retval    : 実行コード　実行コード  -1 失敗  0 成功 
        //
        private static int callback_S7F25(ref DSHMSG rmsg, int end_status, IntPtr save_ptr)
        {
            class_struct.TS7F25_save sdata =
                (class_struct.TS7F25_save)Marshal.PtrToStructure(save_ptr, typeof(class_struct.TS7F25_save));

            int err = 0;
            TFPP_INFO info = new TFPP_INFO();

            // A negative end_status skips decoding, and the callback then receives an empty
            // TFPP_INFO. A decode failure is reported as end_status -1 with whatever info was
            // partly filled.
            if (end_status >= 0)
            {
                HSMS.D_InitItemGet(ref rmsg);

                err = class_S7F25.DecodeS7F26(ref rmsg, ref info);

                if (err < 0)
                    end_status = -1;
            }

            // コールバック
            if (sdata.callback_class == null)
                sdata.callback_app(end_status, info, sdata.upara);
            else
                sdata.callback_class(end_status, info, save_ptr);

            // セーブポインタを解放
            PRILAVEL_Malloc.FreeMemory(save_ptr);

            // This always returns 0. Send or decode errors reach the application only through
            // end_status.
            return 0;
        }

        /// Function   : S7F25送信（イベントファイル内容取得）待ち
        /// Syntax     : public int SendS7F25_wait(string fppid, ref TFPP_INFO info)
        /// \brief     : FPP名に対応するイベントレポートの属性内容取得完了待ち送信処理
        /// \param     : パラメータ    fppid　ファイル名
        /// \param     : パラメータ    info  FPP情報
        /// \par       : 備考
        /// \retval    : 実行コード　実行コード  -1 失敗  0 成功 
        //
        public int SendS7F25_wait(string fppid, ref TFPP_INFO info)
        {
            // An unknown fppid fails with -1 before any message is built. On success, info starts
            // as the stored entry and is then overwritten by the decoded reply.
            info = EngAPI.M_FPP.get_TFPP_INFO(fppid);
            if (info == null)
                return -1;
            DSHMSG smsg = new DSHMSG();
            DSHMSG rrmsg = new DSHMSG();

            // ＳＥＣＳコードを作成
            int err = class_S7F25.EncodeS7F25(ref smsg, fppid);
            if (err < 0)
                return -1;

            // 結果格納領域を取得
            IntPtr save_ptr = PRILAVEL_Malloc.AllocMem(Marshal.SizeOf(smsg), (int)CMES_DSHMEM.DSHMEM_RECV_SIREC);

            // 送信実行
            err = MsgSendReq.send_req(ref smsg, save_ptr, 10, null, IntPtr.Zero);
            if (err >= 0)
            {
                // ポインタを構造体に変換
                rrmsg = (DSHMSG)Marshal.PtrToStructure(save_ptr, typeof(DSHMSG));

                err = class_S7F25.DecodeS7F26(ref rrmsg, ref info);

                // メッセージクリア
                HSMS_LIB.free_DSHMSG(ref rrmsg);
            }

            // 送信メッセージを解放
            HSMS_LIB.free_DSHMSG(ref smsg);
            PRILAVEL_Malloc.FreeMemory(save_ptr);

            // 完了ステータスを返す
            return err;
        }
    }
    //##22\210_主要構成\1500_資源管理\0200_EngAPIクラス仕様.txt
    //HOST <- EQP S7 送信API
    public class class_SendS7F27
    {
        /// Function   : S7F27送信要求
        /// Syntax     : public int SendS7F27(TPP_PVS_LIST info, IntPtr save_ptr)
        /// \brief     : S7F27メッセージ送信要求
        /// \param     : パラメータ info 送信する情報
        /// \param     : パラメータ  save_ptr セーブポインタ
        /// \par       : 備考
        /// \retval    : 実行コード　実行コード  -1 失敗  0 成功 
        //
        public int SendS7F27(TPP_PVS_LIST info, IntPtr save_ptr)
        {
            DSHMSG smsg = new DSHMSG();

            // ＳＥＣＳコードを作成
            int err = class_S7F27.EncodeS7F27(ref smsg, info);
            if (err < 0)
                return -1;

            // 送信実行
            err = SendS7F27_go(ref smsg, save_ptr);

            return err;
        }
        /// Function   : S7F27送信処理
        /// Syntax     : public int SendS7F27(TPP_PVS_LIST info, class_CALLBACK.callback_S7F28 callback, uint upara)
        /// \brief     : S7F27メッセージ送信要求
        /// \param     : パラメータ info 送信する情報
        /// \param     : パラメータ  callback コールバック
        /// \param     : パラメータ  upara コールバックパラメータ
        /// \par       : 備考
        /// \retval    : 実行コード　実行コード  -1 失敗  0 成功 
        //
        public int SendS7F27(TPP_PVS_LIST info, class_CALLBACK.callback_S7F28 callback, uint upara)
        {
            DSHMSG smsg = new DSHMSG();

            // ＳＥＣＳコードを作成
            int err = class_S7F27.EncodeS7F27(ref smsg, info);
            if (err < 0)
                return -1;

            // コールバック情報登録
            class_struct.TS7F27_save sdata_tmp = new class_struct.TS7F27_save();

            sdata_tmp.callback_app = callback;
            sdata_tmp.upara = upara;

            IntPtr save_ptr = PRILAVEL_Malloc.AllocMem(Marshal.SizeOf(sdata_tmp), (int)CMES_DSHMEM.DSHMEM_SEND_OPREP);
            Marshal.StructureToPtr(sdata_tmp, save_ptr, false);

            // 送信実行
            err = SendS7F27_go(ref smsg, save_ptr);

            if (err < 0)
                PRILAVEL_Malloc.FreeMemory(save_ptr);

            return err;
        }

        /// Function   : S7F27送信処理
        /// Syntax     : public int SendS7F27_go(ref DSHMSG smsg, IntPtr save_ptr)
        /// \brief     : S7F27メッセージ送信処理
        /// \param     : パラメータ smsg 送信メッセージ
        /// \param     : パラメータ  save_ptr セーブポインタ 
        /// \par       : 備考
        /// \retval    : 実行コード　実行コード  -1 失敗  0 成功 
        //
        public int SendS7F27_go(ref DSHMSG smsg, IntPtr save_ptr)
        {
            int err = MsgSendReq.send_req(ref smsg, IntPtr.Zero, 9, cback_S7F27, save_ptr);

            // S7F27送信情報を解放
            HSMS_LIB.free_DSHMSG(ref smsg);

            return err;
        }

        // コールバック
        static class_CALLBACK.callback_send_rsp cback_S7F27 = new class_CALLBACK.callback_send_rsp(callback_S7F27);
        /// Function   : S7F27送信コールバック
        /// Syntax     : private static int callback_S7F27(ref DSHMSG rsmsg, int end_status, IntPtr save_ptr)
        /// \brief     : S7F27メッセージ送信コールバック
        /// \param     : パラメータ rsmsg 受信メッセージ
        /// \param     : パラメータ  end_status 終了ステータス
        /// \param     : パラメータ  save_ptr セーブポインタ
        /// \par       : 備考
        /// \retval    : 実行コード　実行コード  -1 失敗  0 成功 
        //
        private static int callback_S7F27(ref DSHMSG rsmsg, int end_status, IntPtr save_ptr)
        {
            class_struct.TS7F27_save sdata =
                (class_struct.TS7F27_save)Marshal.PtrToStructure(save_ptr, typeof(class_struct.TS7F27_save));

            int err = 0;
            int acs = 0;

            if (end_status >= 0)
            {
                HSMS.D_InitItemGet(ref rsmsg);

                // One binary item is read into acs. On error, end_status becomes -1 and acs keeps
                // its initial 0.
                err = HSMS.D_GetItem(ref rsmsg, (int)SECS.SECS_BINARY, ref acs, 1);

                if (err < 0)
                    end_status = -1;
            }

            // コールバック
            if (sdata.callback_class == null)
                sdata.callback_app(end_status, acs, sdata.upara);
            else
                sdata.callback_class(end_status, acs, save_ptr);

            // セーブポインタを解放
            PRILAVEL_Malloc.FreeMemory(save_ptr);

            return 0;
        }
        
        /// <summary>
        /// Unlike the other wait variants, only the send status is returned here. The reply buffer
        /// is freed without being decoded.
        /// </summary>
        public int SendS7F27_wait(TPP_PVS_LIST info)
        {
            DSHMSG smsg = new DSHMSG();

            // ＳＥＣＳコードを作成
            int err = class_S7F27.EncodeS7F27(ref smsg, info);
            if (err < 0)
                return -1;
            IntPtr save_ptr = PRILAVEL_Malloc.AllocMem(Marshal.SizeOf(smsg), (int)CMES_DSHMEM.DSHMEM_RECV_OPREP);

            // 送信実行
            err = MsgSendReq.send_req(ref smsg, save_ptr, 9, null, IntPtr.Zero);
            if (err >= 0)
            {
                DSHMSG rrmsg = (DSHMSG)Marshal.PtrToStructure(save_ptr, typeof(DSHMSG));
                HSMS_LIB.free_DSHMSG(ref rrmsg);
            }

            // S7F27送信情報を解放
            HSMS_LIB.free_DSHMSG(ref smsg);

            PRILAVEL_Malloc.FreeMemory(save_ptr);
            return err;
        }

    }
    //##25\210_主要構成\1500_資源管理\0202_EngAPIクラス仕様(継承ラベル通知終了報告から受信).txt
    //HOST <- EQP S7 送信API
    public class class_SendS7F29
    {
        /// Function   : SendS7F29送信要求
        /// Syntax     : public int SendS7F29(uint length, IntPtr save_ptr)
        /// \brief     : S7F29送信要求
        /// \param     : パラメータ length　文字列長さ
        /// \param     : パラメータ    save_ptr　セーブポインタ
        /// \par       : 備考
        /// \retval    : 実行コード　実行コード  -1 失敗  0 成功 
        //
        public int SendS7F29(uint length, IntPtr save_ptr)
        {
            DSHMSG smsg = new DSHMSG();

            // ＳＥＣＳコードを作成
            int err = class_S7F29.EncodeS7F29(ref smsg, ref length);
            if (err < 0)
                return -1;

            // 送信実行
            err = SendS7F29_go(ref smsg, save_ptr);

            return err;
        }
        /// Function   : S7F29送信要求
        /// Syntax     : public int SendS7F29(uint length, class_CALLBACK.callback_S7F30 callback, uint upara)
        /// \brief     : S7F29送信要求　通常コールバック
        /// \param     : パラメータ length　文字列長さ
        /// \param     : パラメータ    callback コールバック
        /// \param     : パラメータ    upara パラメータ
        /// \par       : 備考
        /// \retval    : 実行コード　実行コード  -1 失敗  0 成功 
        //
        public int SendS7F29(uint length, class_CALLBACK.callback_S7F30 callback, uint upara)
        {
            DSHMSG smsg = new DSHMSG();

            // ＳＥＣＳコードを作成
            int err = class_S7F29.EncodeS7F29(ref smsg, ref length);
            if (err < 0)
                return -1;

            // コールバック情報登録
            class_struct.TS7F29_save sdata_tmp = new class_struct.TS7F29_save();

            sdata_tmp.callback_app = callback;
            sdata_tmp.upara = upara;

            IntPtr save_ptr = PRILAVEL_Malloc.AllocMem(Marshal.SizeOf(sdata_tmp), (int)CMES_DSHMEM.DSHMEM_SEND_OPCALL);
            Marshal.StructureToPtr(sdata_tmp, save_ptr, false);

            // 送信実行
            err = SendS7F29_go(ref smsg, save_ptr);

            if (err < 0)
                PRILAVEL_Malloc.FreeMemory(save_ptr);

            return err;

        }
        /// Function   : SendS7F29送信処理
        /// Syntax     : public int SendS7F29_go(ref DSHMSG smsg, IntPtr save_ptr)
        /// \brief     : S7F29送信処理
        /// \param     : パラメータ smsg S7F29メッセージ
        /// \param     : パラメータ    save_ptr セーブポインタ
        /// \par       : 備考
        /// \retval    : 実行コード　実行コード  -1 失敗  0 成功 
        //
        public int SendS7F29_go(ref DSHMSG smsg, IntPtr save_ptr)
        {
            int err = MsgSendReq.send_req(ref smsg, IntPtr.Zero, 9, cback_S7F29, save_ptr);

            // S7F29送信情報を解放
            HSMS_LIB.free_DSHMSG(ref smsg);

            return err;
        }

        // コールバック
        static class_CALLBACK.callback_send_rsp cback_S7F29 = new class_CALLBACK.callback_send_rsp(callback_S7F29);
        /// Function   : S7F29送信完了コールバック
        /// Syntax     : private static int callback_S7F29(ref DSHMSG rsmsg, int end_status, IntPtr save_ptr)
        /// \brief     : S7F29送信完了コールバック
        /// \param     : パラメータ rsmsg　終了メッセージ
        /// \param     : パラメータ     end_status　終了ステータス
        /// \param     : パラメータ    save_ptr　セーブポインタ
        /// \par       : 備考
        /// \retval    : 実行コード　実行コード  -1 失敗  0 成功 
        //
        private static int callback_S7F29(ref DSHMSG rsmsg, int end_status, IntPtr save_ptr)
        {
            class_struct.TS7F29_save sdata =
                (class_struct.TS7F29_save)Marshal.PtrToStructure(save_ptr, typeof(class_struct.TS7F29_save));

            int err = 0;
            int pgnt = 0;

            if (end_status >= 0)
            {
                HSMS.D_InitItemGet(ref rsmsg);

                // One binary item is read into pgnt. It stays 0 if the reply could not be read.
                err = HSMS.D_GetItem(ref rsmsg, (int)SECS.SECS_BINARY, ref pgnt, 1);

                if (err < 0)
                    end_status = -1;
            }

            // コールバック
            if (sdata.callback_class == null)
                sdata.callback_app(end_status, pgnt, sdata.upara);
            else
                sdata.callback_class(end_status, pgnt, save_ptr);

            // セーブポインタを解放
            PRILAVEL_Malloc.FreeMemory(save_ptr);

            return 0;
        }
        /// Function   : SendS7F29送信処理　完了待ち
        /// Syntax     : public int SendS7F29_wait(uint length, ref int ppgnt)
        /// \brief     : S7F29送信処理。完了待ち
        /// \param     : パラメータ length　文字字長さ
        /// \param     : パラメータ    ppgnt　継承完了
        /// \par       : 備考
        /// \retval    : 実行コード　実行コード  -1 失敗  0 成功 
        //
        public int SendS7F29_wait(uint length, ref int ppgnt)
        {
            DSHMSG smsg = new DSHMSG();
            DSHMSG rrmsg = new DSHMSG();

            // ＳＥＣＳコードを作成
            int err = class_S7F29.EncodeS7F29(ref smsg, ref length);
            if (err < 0)
                return -1;

            // 結果格納領域を取得
            IntPtr save_ptr = PRILAVEL_Malloc.AllocMem(Marshal.SizeOf(smsg), (int)CMES_DSHMEM.DSHMEM_RECV_OPCALL);

            // 送信実行
            err = MsgSendReq.send_req(ref smsg, save_ptr, 9, null, IntPtr.Zero);

            if (err >= 0)
            {
                // ポインタを構造体に変換
                rrmsg = (DSHMSG)Marshal.PtrToStructure(save_ptr, typeof(DSHMSG));

                err = class_S7F29.DecodeS7F30(ref rrmsg, ref ppgnt);

                // メッセージクリア
                HSMS_LIB.free_DSHMSG(ref rrmsg);
            }

            // 送信メッセージを解放
            HSMS_LIB.free_DSHMSG(ref smsg);
            PRILAVEL_Malloc.FreeMemory(save_ptr);

            // 完了ステータスを返す
            return err;

        }
    }

    //##22\210_主要構成\1500_資源管理\0200_EngAPIクラス仕様.txt
    //HOST <- EQP S7 送信API
    public class class_SendS7F3
    {
        /// Function   : S7F3送信要求
        /// Syntax     : public int SendS7F3(string ppid, IntPtr save_ptr)
        /// \brief     : S7F3送信要求
        /// \param     : パラメータ ppid レシピ格納先
        /// \param     : パラメータ    save_ptr　セーブポインタ
        /// \par       : 備考
        /// \retval    : 実行コード　実行コード  -1 失敗  0 成功 
        //
        public int SendS7F3(string ppid, IntPtr save_ptr)
        {
            TPP_INFO info = new TPP_INFO();
            info = EngAPI.M_PP.get_TPP_INFO(ppid);

            // An unknown ppid returns -1 before any message is built, so nothing needs freeing.
            if (info == null)
                return -1;

            DSHMSG smsg = new DSHMSG();
            int err = class_S7F3.EncodeS7F3(ref smsg, info);
            if (err < 0)
                return -1;

            err = SendS7F3_go(ref smsg, save_ptr);

            return err;

        }
        /// Function   : S7F3送信要求
        /// Syntax     : public int SendS7F3(string ppid, class_CALLBACK.callback_S7F4 callback, uint upara)
        /// \brief     : S7F3送信要求。通常コールバック
        /// \param     : パラメータ    ppid　レシピ格納先
        /// \param     : パラメータ    callback　コールバック
        /// \param     : パラメータ    upara　パラメータ
        /// \par       : 備考
        /// \retval    : 実行コード　実行コード  -1 失敗  0 成功 
        //
        public int SendS7F3(string ppid, class_CALLBACK.callback_S7F4 callback, uint upara)
        {
            TPP_INFO info = new TPP_INFO();
            info = EngAPI.M_PP.get_TPP_INFO(ppid);

            if (info == null)
                return -1;

            DSHMSG smsg = new DSHMSG();
            int err = class_S7F3.EncodeS7F3(ref smsg, info);
            if (err < 0)
                return -1;

            // コールバック情報登録
            class_struct.TS7F3_save sdata_tmp = new class_struct.TS7F3_save();

            sdata_tmp.callback_app = callback;
            sdata_tmp.upara = upara;

            IntPtr save_ptr = PRILAVEL_Malloc.AllocMem(Marshal.SizeOf(sdata_tmp), (int)CMES_DSHMEM.DSHMEM_SEND_RECPLST);
            Marshal.StructureToPtr(sdata_tmp, save_ptr, false);

            // 送信実行
            err = SendS7F3_go(ref smsg, save_ptr);

            // エラー時
            if (err < 0)
                PRILAVEL_Malloc.FreeMemory(save_ptr);

            return err;
        }
        /// Function   : S7F3送信処理
        /// Syntax     : public int SendS7F3_go(ref DSHMSG smsg, IntPtr save_ptr)
        /// \brief     : S7F3送信処理
        /// \param     : パラメータ  smsg   送信メッセージ
        /// \param     : パラメータ    save_ptr　セーブポインタ
        /// \par       : 備考
        /// \retval    : 実行コード　実行コード  -1 失敗  0 成功 
        //
        public int SendS7F3_go(ref DSHMSG smsg, IntPtr save_ptr)
        {
            int err = MsgSendReq.send_req(ref smsg, IntPtr.Zero, 9, cback_S7F3, save_ptr);

            // S7F3送信情報を解放
            HSMS_LIB.free_DSHMSG(ref smsg);

            return err;
        }

        // コールバック
        static class_CALLBACK.callback_send_rsp cback_S7F3 = new class_CALLBACK.callback_send_rsp(callback_S7F3);
        /// Function   : S7F3送信コールバック
        /// Syntax     : private static int callback_S7F3(ref DSHMSG rsmsg, int end_status, IntPtr save_ptr)
        /// \brief     : S7F3送信コールバック
        /// \param     : パラメータ   rsmsg 返信メッセージ
        /// \param     : パラメータ    end_status　終了ステータス
        /// \param     : パラメータ    save_ptr　セーブポインタ
        /// \par       : 備考
        /// \retval    : 実行コード　実行コード  -1 失敗  0 成功 
        //
        private static int callback_S7F3(ref DSHMSG rsmsg, int end_status, IntPtr save_ptr)
        {

            int err = 0;
            // ack starts at 1, so a failed transfer or decode hands the callback a non-zero ack
            // rather than 0.
            int ack = 1;

            // The block was written as TS7F3_save but is read back as TTYPE_ACK_save, so the two
            // structs must keep the same layout.
            class_struct.TTYPE_ACK_save sdata =
                (class_struct.TTYPE_ACK_save)Marshal.PtrToStructure(save_ptr, typeof(class_struct.TTYPE_ACK_save));

            if (end_status >= 0)
            {
                HSMS.D_InitItemGet(ref rsmsg);

                err = HSMS.D_GetItem(ref rsmsg, (int)SECS.SECS_BINARY, ref ack, 1);

                if (err < 0)
                    end_status = -1;
            }

            // コールバック
            if (sdata.callback_class == null)
                sdata.callback_app(end_status, ack, sdata.upara);
            else
                sdata.callback_class(end_status, ack, save_ptr);

            // セーブポインタを解放
            PRILAVEL_Malloc.FreeMemory(save_ptr);

            return 0;
        }

        /// Function   : S7F3送信完了待ち
        /// Syntax     : public int SendS7F3_wait(string ppid, ref int ack7)
        /// \brief     : S7F3送信要求。処理待ち
        /// \param     : パラメータ   ppid　レシピファイル
        /// \param     : パラメータ    ack7　ACK
        /// \par       : 備考
        /// \retval    : 実行コード　実行コード  -1 失敗  0 成功 
        //
        public int SendS7F3_wait(string ppid, ref int ack7)
        {
            TPP_INFO info = new TPP_INFO();
            info = EngAPI.M_PP.get_TPP_INFO(ppid);

            if (info == null)
                return -1;

            DSHMSG smsg = new DSHMSG();
            DSHMSG rrmsg = new DSHMSG();
            int err = class_S7F3.EncodeS7F3(ref smsg, info);
            if (err < 0)
                return -1;

            // 結果格納領域を取得
            IntPtr save_ptr = PRILAVEL_Malloc.AllocMem(Marshal.SizeOf(smsg), (int)CMES_DSHMEM.DSHMEM_RECV_RECPLST);

            // 送信実行
            err = MsgSendReq.send_req(ref smsg, save_ptr, 9, null, IntPtr.Zero);

            if (err >= 0)
            {
                // ポインタを構造体に変換
                rrmsg = (DSHMSG)Marshal.PtrToStructure(save_ptr, typeof(DSHMSG));

                err = class_S7F3.DecodeS7F4(ref rrmsg, ref ack7);

                // メッセージクリア
                HSMS_LIB.free_DSHMSG(ref rrmsg);
            }

            // 送信メッセージを解放
            HSMS_LIB.free_DSHMSG(ref smsg);
            PRILAVEL_Malloc.FreeMemory(save_ptr);

            // 完了ステータスを返す
            return err;

        }
    }

    //##22\210_主要構成\1500_資源管理\0200_EngAPIクラス仕様.txt
    //HOST <- EQP S7 送信API
    public class class_SendS7F5
    {
        /// Function   : S7F5送信要求
        /// Syntax     : public int SendS7F5(string ppid, IntPtr save_ptr)
        /// \brief     : S7F5送信要求
        /// \param     : パラメータ    ppid　ファイル名
        /// \param     : パラメータ    save_ptr セーブポインタ
        /// \par       : 備考
        /// \retval    : 実行コード　実行コード  -1 失敗  0 成功 
        //
        public int SendS7F5(string ppid, IntPtr save_ptr)
        {
            DSHMSG smsg = new DSHMSG();

            // ＳＥＣＳコードを作成
            int err = class_S7F5.EncodeS7F5(ref smsg, ppid);
            if (err < 0)
                return -1;

            // 送信実行
            err = SendS7F5_go(ref smsg, save_ptr);
            return err;

        }
        /// Function   : S7F5送信コールバック要求
        /// Syntax     : public int SendS7F5(string ppid, class_CALLBACK.callback_S7F6 callback, uint upara)
        /// \brief     : S7F5送信要求 通常コールバック
        /// \param     : パラメータ    ppid　ファイル名
        /// \param     : パラメータ    callback　コールバック
        /// \param     : パラメータ    upara　コールバックパラメータ
        /// \par       : 備考
        /// \retval    : 実行コード　実行コード  -1 失敗  0 成功 
        //
        public int SendS7F5(string ppid, class_CALLBACK.callback_S7F6 callback, uint upara)
        {
            DSHMSG smsg = new DSHMSG();

            // ＳＥＣＳコードを作成
            int err = class_S7F5.EncodeS7F5(ref smsg, ppid);
            if (err < 0)
                return -1;

            // コールバック情報登録
            class_struct.TS7F5_save sdata_tmp = new class_struct.TS7F5_save();

            sdata_tmp.callback_app = callback;
            sdata_tmp.upara = upara;

            IntPtr save_ptr = PRILAVEL_Malloc.AllocMem(Marshal.SizeOf(sdata_tmp), (int)CMES_DSHMEM.DSHMEM_SEND_RECP);
            Marshal.StructureToPtr(sdata_tmp, save_ptr, false);

            // 送信実行
            err = SendS7F5_go(ref smsg, save_ptr);

            // エラー時
            if (err < 0)
                PRILAVEL_Malloc.FreeMemory(save_ptr);

            return err;
        }
        /// Function   : S7F5送信処理
        /// Syntax     : public int SendS7F5_go(ref DSHMSG smsg, IntPtr save_ptr)
        /// \brief     : S7F5送信処理
        /// \param     : パラメータ  smsg   送信メッセージ
        /// \param     : パラメータ    save_ptr　セーブポインタ
        /// \par       : 備考
        /// \retval    : 実行コード　実行コード  -1 失敗  0 成功 
        //
        public int SendS7F5_go(ref DSHMSG smsg, IntPtr save_ptr)
        {
            int err = MsgSendReq.send_req(ref smsg, IntPtr.Zero, 10, cback_S7F5, save_ptr);

            // S7F5送信情報を解放
            HSMS_LIB.free_DSHMSG(ref smsg);

            return err;
        }

        // コールバック
        static class_CALLBACK.callback_send_rsp cback_S7F5 = new class_CALLBACK.callback_send_rsp(callback_S7F5);
        /// Function   : S7F5送信コールバック
        /// Syntax     : private static int callback_S7F5(ref DSHMSG rmsg, int end_status, IntPtr save_ptr)
        /// \brief     : S7F5送信コールバック
        /// \param     : パラメータ   rmsg 返信メッセージ
        /// \param     : パラメータ    end_status　終了ステータス
        /// \param     : パラメータ    save_ptr　セーブポインタ
        /// \par       : 備考
        /// \retval    : 実行コード　実行コード  -1 失敗  0 成功 
        //
        private static int callback_S7F5(ref DSHMSG rmsg, int end_status, IntPtr save_ptr)
        {
            class_struct.TS7F5_save sdata =
                (class_struct.TS7F5_save)Marshal.PtrToStructure(save_ptr, typeof(class_struct.TS7F5_save));

            int err = 0;
            TPP_INFO info = new TPP_INFO();

            if (end_status >= 0)
            {
                HSMS.D_InitItemGet(ref rmsg);

                err = class_S7F5.DecodeS7F6(ref rmsg, ref info);

                if (err < 0)
                    end_status = -1;
            }

            // コールバック
            if (sdata.callback_class == null)
                sdata.callback_app(end_status, info, sdata.upara);
            else
                sdata.callback_class(end_status, info, save_ptr);

            // セーブポインタを解放
            PRILAVEL_Malloc.FreeMemory(save_ptr);

            return 0;
        }

        /// Function   : S7F5送信 待ち
        /// Syntax     : public int SendS7F5_wait(string ppid, ref TPP_INFO info)
        /// \brief     : S7F5送信。処理待ち
        /// \param     : パラメータ    ppid　ファイル名
        /// \param     : パラメータ    info　レシピ情報
        /// \par       : 備考
        /// \retval    : 実行コード　実行コード  -1 失敗  0 成功 
        //
        public int SendS7F5_wait(string ppid, ref TPP_INFO info)
        {
            info = EngAPI.M_PP.get_TPP_INFO(ppid);
            if (info == null)
                return -1;
            DSHMSG smsg = new DSHMSG();
            DSHMSG rrmsg = new DSHMSG();

            // ＳＥＣＳコードを作成
            int err = class_S7F5.EncodeS7F5(ref smsg, ppid);
            if (err < 0)
                return -1;

            // 結果格納領域を取得
            IntPtr save_ptr = PRILAVEL_Malloc.AllocMem(Marshal.SizeOf(smsg), (int)CMES_DSHMEM.DSHMEM_RECV_RECP);

            // 送信実行
            err = MsgSendReq.send_req(ref smsg, save_ptr, 10, null, IntPtr.Zero);

            if (err >= 0)
            {
                // ポインタを構造体に変換
                rrmsg = (DSHMSG)Marshal.PtrToStructure(save_ptr, typeof(DSHMSG));

                err = class_S7F5.DecodeS7F6(ref rrmsg, ref info);

                // メッセージクリア
                HSMS_LIB.free_DSHMSG(ref rrmsg);
            }

            // 送信メッセージを解放
            HSMS_LIB.free_DSHMSG(ref smsg);

            PRILAVEL_Malloc.FreeMemory(save_ptr);
            // 完了ステータスを返す
            return err;
        }

    }
    //##22\210_主要構成\1500_資源管理\0200_EngAPIクラス仕様.txt
    //HOST-> EQP S7 受信スプール API
    public class class_Spool : IDisposable
    {
        //破棄されているかどうかを判断する。
        private bool disposed = false;

        // mutex
        private static object syncObject = new object();
        static void get_mutex()
        {
            System.Threading.Monitor.Enter(syncObject);
        }
        /// <summary>
        /// This is public while get_mutex is private. Calling it from a thread that does not hold
        /// syncObject makes Monitor.Exit throw SynchronizationLockException.
        /// </summary>
        public static void rls_mutex()
        {
            System.Threading.Monitor.Exit(syncObject);
        }

        //##22\210_主要構成\1200_回線管理\0040_送信・受信処理概要.txt
        public TSPOOL_INFO spool_tab = new TSPOOL_INFO();

        /// Function   : スプール情報を設定する
        /// Syntax     : public class_Spool()
        /// \brief     : スプール情報を設定する
        //
        public class_Spool()
        {
            //##23\270_資料\05_ENG\100_プロトコル詳細\S1~S9.pdf
            //	存在しないストリーム、結果はIllegal Function
            //	1~9、13~63はは存在しない。
            spool_tab.stre_list = new TSTRE_INFO[128];
        }
        /// Function   : デストラクタ
        /// Syntax     : ~class_Spool()
        /// \brief     : デストラクタ
        //
        ~class_Spool()
        {
            // The finalizer goes through the same path, and the disposed flag makes any later
            // Dispose call a no-op.
            Dispose();
        }

        //リソースを解放する
        public void Dispose()
        {
            //すでに破棄されている場合は、すぐに戻る。
            if (disposed)
            {
                return;
            }
            // アンマネージタリソースを解放する
            clear();
            
            // アンマネージタリソースを解放したことを示す
            disposed = true;
        }

        /// Function   : スプール情報を解放する
        /// Syntax     : public void clear()
        /// \brief     : スプール情報を解放する
        //
        public void clear()
        {
            // The table is recreated if missing so that clear always leaves a usable spool_tab.
            if (spool_tab == null)
                spool_tab = new TSPOOL_INFO();

            spool_tab.clear();
        }
        /// Function   : ストリームのスプール情報を解放する
        /// Syntax     : public void clear(int s)
        /// \brief     : ストリームのスプール情報を解放する
        /// \param     : ストリーム番号 s
        //
        public void clear(int s)
        {
            if (spool_tab == null)
                return;

            // Valid stream numbers are 2..127, matching the 128-slot stre_list. Slots 0 and 1 are
            // never filled by these methods.
            if (s < 2 || s > 127)
                return;

            if (spool_tab.stre_list[s] == null)
                return;

            // Only the count is reset. The entry and its func_list stay allocated, and
            // get/CheckSpoolMsg ignore entries beyond f_count.
            spool_tab.stre_list[s].f_count = 0;
        }
        /// Function   : ストリームのスプール情報を設定する
        /// Syntax     : public int set(int s, int f_count, int[] func_list)
        /// \brief     : ストリームのスプール情報を設定する
        /// \param     : ストリーム番号 s
        /// \param     : 送信メッセージ数 f_count
        /// \param     : 送信メッセージ番号群 func_list
        //
        public int set(int s, int f_count, int[] func_list)
        {
            if (spool_tab == null)
                return -1;

            if (s < 2 || s > 127)
                return -1;

            // Existing functions are dropped first, so set replaces the list. f_count must not
            // exceed func_list.Length, and f_count of 0 or less just leaves the stream empty.
            clear(s);   // 一度リセットして0にしておいてから登録

            for (Int32 k = 0; k < f_count; k++)
            {
                add_spool_SF(s, func_list[k]);
            }

            return 0;
        }
        /// Function   : 指定したストリームのスプール情報にメッセージを追加する
        /// Syntax     : public int add_spool_SF(int s, int func)
        /// \brief     : 指定したストリームのスプール情報にメッセージを追加する
        /// \param     : ストリーム番号 s
        /// \param     : メッセージ番号 func
        /// \retval    : ストリームに登録されているメッセージ数
        //
        public int add_spool_SF(int s, int func)
        {
            if (spool_tab == null)
                return -1;

            if (s < 2 || s > 127)
                return -1;

            int f_count = 0;

            if (spool_tab.stre_list[s] == null)
                spool_tab.stre_list[s] = new TSTRE_INFO();

            f_count = spool_tab.stre_list[s].f_count;

            // The array grows by one per call, and a null func_list becomes a new one-element
            // array. After clear(s), the old array is reused from index 0 and shrunk on the first
            // add. Duplicates are not rejected.
            Array.Resize(ref spool_tab.stre_list[s].func_list, f_count + 1);

            spool_tab.stre_list[s].func_list[f_count] = func;
            spool_tab.stre_list[s].f_count++;

            return spool_tab.stre_list[s].f_count;
        }
        /// Function   : 指定したストリームのスプール情報を取得する
        /// Syntax     : public int get(int s, int[] flist)
        /// \brief     : 指定したストリームのスプール情報を取得する
        /// \param     : ストリーム番号 s
        /// \param     : メッセージ番号群 flist
        /// \retval    : ストリームに登録されているメッセージ数
        //
        public int get(int s, int[] flist)
        {
            int f_count = 0;

            if (spool_tab == null)
                return -1;

            if (s < 2 || s > 127)
                return -1;

            if (spool_tab.stre_list[s] == null)
            {
                // A stream that was never registered reports 0 and leaves flist untouched.
                // Otherwise flist must have room for f_count entries.
                return f_count;
            }

            f_count = spool_tab.stre_list[s].f_count;

            for (Int32 k = 0; k < f_count; k++)
            {
                flist[k] = spool_tab.stre_list[s].func_list[k];
            }

            return f_count;

        }
        //##22\210_主要構成\1500_資源管理\0250_受信スプーリング機能起動仕様.txt
        //スプール管理用の変数
        public static Queue<Int32> spool_msg_queue = new Queue<Int32>(256);   //スプール管理用 メッセージメモリー管理番号格納キュー
        public static Queue<Int32> spool_queue = new Queue<Int32>(128);       // スプール管理用 
        public static Queue<String> spool_file_queue = new Queue<String>(128);// スプール管理用

        /// Function   : スプール　メッセージ処理番号格納
        /// Syntax     : public static void put_spool_msg_queue(int mgrx)
        /// \brief     : スプール　メッセージ処理番号格納
        /// \param     : パラメータ mgrx
        //
        public static void put_spool_msg_queue(Int32 mgrx)
        {
            get_mutex();
            // This pairs with get_spool_msg_queue, which reads the same spool_queue. Both go
            // through syncObject, so producers and consumers may run on different threads.
            spool_queue.Enqueue(mgrx);
            rls_mutex();
        }
        /// Function   : スプール メッセージ処理番号取得　0のチェック用
        /// Syntax     : public static bool get_spool_msg_queue(ref int mgrx)
        /// \brief     : スプール メッセージ処理番号取得
        /// \param     : パラメータ ref mgrx
        /// \par       : 備考
        /// \retval    : 戻り値はtrueが正常で、falseが0
        //
        public static bool get_spool_msg_queue(ref Int32 mgrx)
        {
            get_mutex();
            if (spool_queue.Count == 0)
            {
                // The lock must be released on every return path. Monitor has no timeout here, so
                // a path that returned while holding it would block every later queue call.
                rls_mutex();
                return false;
            }
            mgrx = spool_queue.Dequeue();
            rls_mutex();

            // A dequeued 0 is already removed from the queue but is reported as false, the same as
            // an empty queue. purge therefore stops at the first 0 and leaves any later entries
            // queued.
            if (mgrx == 0)
                return false;
            else
                return true;
            
        }
        /// Function   : スプール　メッセージファイル名格納
        /// Syntax     : public static void put_spool_queue(string msg_file)
        /// \brief     : スプール　メッセージファイル名格納
        /// \param     : パラメータ  msg_file　ファイル名
        //
        public static void put_spool_queue( string msg_file )
        {
            get_mutex();
            spool_file_queue.Enqueue(msg_file);
            rls_mutex();
        }
        /// Function   : スプール メッセージファイル名取得
        /// Syntax     : public static bool get_spool_queue(ref string msg_file)
        /// \brief     : スプール メッセージファイル名取得
        /// \param     : パラメータ ref　msg_file　受取変数
        //
        public static bool get_spool_queue(ref string msg_file)
        {
            get_mutex();
            if (spool_file_queue.Count <= 0)
            {
                rls_mutex();
                return false;
            }
            msg_file = spool_file_queue.Dequeue();
            rls_mutex();
            if( msg_file == null )
                return false;
            else
                return true;
        }
        /// Function   : スプール初期化処理
        /// Syntax     : public static void init_spool_file(int startup_flag, int max_msg, int max_transmit, int over_write_flag)
        /// \brief     : スプール初期化処理
        /// \param     : パラメータ  int startup_flag
        /// \param     : パラメータ  int max_msg
        /// \param     : パラメータ  int max_transmit
        /// \param     : パラメータ  int over_write_flag
        //
        public static void init_spool_file(int startup_flag, int max_msg, int max_transmit, int over_write_flag)
        {
        }
        //##22\210_主要構成\1500_資源管理\0250_受信スプーリング機能起動仕様.txt
        /// Function   : スプールチェック
        /// Syntax     : public static int CheckSpoolMsg(int stream, int function)
        /// \brief     : スプールチェック
        /// \param     : パラメータ  int stream
        /// \param     : パラメータ  int function
        /// \par       : 備考
        /// \retval    : 戻り値はストリームに登録されているメッセージ数
        //
        public static int CheckSpoolMsg(int stream, int function)
        {
            // On the equipment side nothing is spooled, whatever is registered.
            if (EngAPI.get_control_side() == (int)GENERALTYPE.EQP_SIDE)
            {
                return (int)GENERALTYPE.NO;
            }

            // 登録されている場合、チェック
            if (EngAPI.M_SPOOL.spool_tab.stre_list[stream] != null && EngAPI.M_SPOOL.spool_tab.stre_list[stream].f_count > 0)
            {
                for (int k = 0; k < EngAPI.M_SPOOL.spool_tab.stre_list[stream].f_count; k++)
                {
                    if (EngAPI.M_SPOOL.spool_tab.stre_list[stream].func_list[k] == function) // 登録されているメッセージに含まれているか？
                    {
                        return (int)GENERALTYPE.YES; // 受信したメッセージはスプール対象
                    }
                }
            }

            return (int)GENERALTYPE.NO;
        }
        //##22\210_主要構成\1500_資源管理\0230_スプーリング機能停止仕様.txt
        ///\fn         :static void purge()
        ///\brief      :スプールキューの中身を破棄する
        ///\param[in]  :void
        ///\param[out] :void
        ///\retval     :void
        public static void purge()
        {
            Int32 mgrx = 0;
            bool err = false;

            while ((err = class_Spool.get_spool_msg_queue(ref mgrx)) == true)
            {
                // A manager number with no entry is skipped. Otherwise its stored message is
                // freed, which empties the spool without sending.
                TMSG_MGR_INFO msg_info = EngAPI.M_TMGR_S.get_mgr_tab(mgrx);
                if (msg_info != null)
                    HSMS_LIB.free_DSHMSG(ref msg_info.smsg);

            }
        }
    }
    //##22\210_主要構成\1500_資源管理\0400_文字列ライブラリ仕様.txt
    //文字列操作ライブラリ
    public class class_str
    {
        // ASCII文字列のバイト数を取得する
        public static Int32 get_str_byte_length(IntPtr ptr)
        {
            // A null pointer counts as zero bytes. Otherwise the ANSI text up to the first 0 byte
            // is counted in Shift_JIS.
            if (ptr == IntPtr.Zero)
                return 0;
            String str = Marshal.PtrToStringAnsi(ptr);
            if (str == null)
                return 0;

            // Byte length is counted in Shift_JIS, where ASCII characters take one byte and
            // double-byte characters take two. For example, "AB" gives 2.
            System.Text.Encoding enc = System.Text.Encoding.GetEncoding("Shift_JIS");
            return enc.GetByteCount(str);
        }
        // ASCII文字列のバイト数を取得する
        public static Int32 get_str_byte_length(String str)
        {
            if (str == null)
                return 0;
            
            System.Text.Encoding enc = System.Text.Encoding.GetEncoding("Shift_JIS");
            return enc.GetByteCount(str);
        }

        // ASCII文字列をlen文字となるように調整する
        public static String adjust_str_byte_length(String str, Int32 len)
        {
            // A null input becomes a single space, so len 3 yields " \0\0".
            if (str == null)
                str = " ";

            Int32 bi = get_str_byte_length(str);

            // The byte count decides whether to cut or pad, and both are done in Shift_JIS
            // bytes. With ASCII input, "abc" with len 5 becomes "abc\0\0", and "abcdef" with
            // len 4 becomes "abcd".
            if (bi > len)
            {
                Int32 n = Math.Min(str.Length, len);
                while (get_str_byte_length(str.Substring(0, n)) > len)
                    n--;
                str = str.Substring(0, n);  //取り切り
                bi = get_str_byte_length(str);
            }
            if (bi < len)
            {
                str = str.PadRight(str.Length + (len - bi), '\0');    // 足りない文はNULL文字で補う
            }
            return str;
        }
        /// Function   : 文字列を数値配列に変換する
        /// Syntax     : public static int copy_str_to_byte(String str, byte[] b_buf, Int32 total_sizef)
        /// \brief     : 文字列を数値配列に変換する
        /// \param     : パラメータ str      元文字列　NULL文字は__使用禁止__
        /// \param     : パラメータ b_buf    b_bufポインタ
        /// \param     : パラメータ total_sizef b_bufサイズ
        /// \par       : 備考
        /// \retval    : 配列に格納されたバイト数　注意！最後にNULLは入らない！
        //
        public static Int32 copy_str_to_byte(String str, byte[] b_buf, Int32 total_sizef)
        {

            Int32 siz = get_str_byte_length(str);

            // An empty or null str writes one 0 byte, so b_buf must have at least one element even
            // then.
            if (siz == 0)  
            {
                b_buf[0] = 0;
                return siz;
            }

            
            IntPtr ptr = PRILAVEL_Malloc.StrToTasmMem(str, (int)CMES_DSHMEM.DSHMEM_CLONE);
            // Exactly siz bytes are copied, with no terminator, so b_buf must hold at least the
            // Shift_JIS byte count of str.
            Marshal.Copy(ptr, b_buf, 0, siz);
            PRILAVEL_Malloc.FreeMemory(ptr);
            return siz;
        }

        /// Function   : buffにstart_posから、入っている文字列をsize分ASCII文字列として読込、buffの整合性を保ちつつ、送る
        /// Syntax     : public static String get_str_from_ch(byte[] buff, ref Int32 start_pos, Int32 size, Int32 total_size)
        /// \brief     : buffにstart_posから、入っている文字列をsize分ASCII文字列として読込、buffの整合性を保ちつつ、送る
        /// \param     : パラメータ  buff バッファ配列
        /// \param     : パラメータ  start_pos　バッファ位置
        /// \param     : パラメータ  size　区切りサイズ番値
        /// \param     : パラメータ  total_size バッファサイズ
        /// \par       : 備考
        /// \retval    : 文字列として読んだものを文字列で格納
        //
        public static String get_str_from_ch(byte[] buff, ref Int32 start_pos, Int32 size, Int32 total_size)
        {

            // This returns "" without moving start_pos when the field would run past total_size. A
            // field whose first byte is 0 also yields "", but start_pos still moves on, so callers
            // cannot tell the two cases apart by the result alone.
            if (start_pos + size > total_size)
                return "";

            // The byte just past the field is overwritten with 0 to end the string and put back
            // afterwards. Because start_pos + size may equal total_size, buff must hold at least
            // total_size + 1 bytes, and it must not be shared with another thread during the call.
            byte bb = buff[start_pos + size];
            buff[start_pos + size] = 0;

            IntPtr buf_ptr = PRILAVEL_Malloc.AllocMem(size + 1, (int)CMES_DSHMEM.DSHMEM_LIB);


            Marshal.Copy(buff, start_pos, buf_ptr, size + 1);

            String str = Marshal.PtrToStringAnsi(buf_ptr);

            PRILAVEL_Malloc.FreeMemory(buf_ptr);

            buff[start_pos + size] = bb;

            // Each call moves the cursor by exactly size, whatever the decoded text length. For
            // example, start_pos 4 and size 3 read bytes 4..6, and start_pos becomes 7. An
            // embedded 0 cuts the returned string short but not the advance.
            start_pos = start_pos + size;

            return str;
        }
        // 指定した文字読み、一致したらその文法を返し、一致しなかったら空白文字を返す
        public static String get_spec_str_from_ch(byte[] buff, ref Int32 start_pos, Int32 size, Int32 total_size, String spec_data)
        {
            String str = get_str_from_ch(buff, ref start_pos, size, total_size);
                       
            // A match returns spec_data itself. Any mismatch returns "", and start_pos has still
            // moved past the field.
            if (str == spec_data)
            {
                return spec_data;
            }
            return "";

        }

        // バッファから、文字列を読んで16進数の数値へ変換
        public static Int32 get_hexdata_from_str(byte[] buff, ref Int32 start_pos, Int32 size, Int32 total_size, ref Int32 hexdata)
        {
            String str = get_str_from_ch(buff, ref start_pos, size, total_size);
            if (str == "")
                return (int)GENERALTYPE.ERR;

            // AllowHexSpecifier accepts bare hex digits only. "1A" gives 26, while a "0x" prefix,
            // a sign or spaces throw FormatException instead of returning ERR.
            hexdata = Int32.Parse(str, System.Globalization.NumberStyles.AllowHexSpecifier);
            return (int)GENERALTYPE.END_OK;
        }
        /// Function   : バッファから、文字列を読んで10進数の数値へ変換
        /// Syntax     : public static Int32 get_decimanldata_from_str(byte[] buff, ref Int32 start_pos, Int32 size, Int32 total_size, ref Int32 decdata)
        /// \brief     : バッファから、文字列を読んで10進数の数値へ変換
        /// \param     : パラメータ  buff バッファ配列
        /// \param     : パラメータ  start_pos　バッファ位置
        /// \param     : パラメータ  size　区切りサイズ番値
        /// \param     : パラメータ  total_size バッファサイズ
        /// \param     : パラメータ  decdata　変数
        //
        public static Int32 get_decimanldata_from_str(byte[] buff, ref Int32 start_pos, Int32 size, Int32 total_size, ref Int32 decdata)
        {
            String str = get_str_from_ch(buff, ref start_pos, size, total_size);
            if (str == "")
                return (int)GENERALTYPE.ERR;

            // Int32.Parse allows surrounding white space and a sign. "042" gives 42, while a
            // non-numeric or overflowing field throws instead of returning ERR.
            decdata = Int32.Parse(str);
            return (int)GENERALTYPE.END_OK;
        }
        /// Function   : 文字列の両端にある空白をすべて除去する
        /// Syntax     : public static String trim_space(String str)
        /// \brief     : 文字列の両端にある空白をすべて除去する
        /// \param     : パラメータ    str 除去前文字列
        /// \par       : 備考
        /// \retval    : 除去後文字列
        //
        public static String trim_space(String str)
        {
            // Only ' ' is removed. Tabs and other white space stay, and a null str throws.
            char[] ss = { ' ' };
            return str.Trim(ss);
        }

        /// Function   : 文字列右側に n 文字分と比較して足りない文字は空白をパッディングする
        /// Syntax     : public static String RightPad(String str, int n)
        /// \brief     : 文字列右側に n 文字分と比較して足りない文字は空白をパッディングする
        /// \param     : パラメータ    str 前文字列
        /// \param     : パラメータ    n　基準桁数
        /// \par       : 備考
        /// \retval    : パッディング後文字列
        //
        public static String RightPad(String str, int n)
        {
            // If str is already n characters or longer, it comes back unchanged and is never
            // shortened.
            n = n - str.Length;
            for (Int32 k = 0; k < n; k++)
                str = str + " ";
            return str;
        }
        public static String LeftPad(String str, int n)
        {
            n = n - str.Length;
            for (Int32 k = 0; k < n; k++)
                str = " " + str;
            return str;
        }
        public static String LeftPad(String str, int n, String ch)
        {
            // ch is prepended once per missing character, so a ch longer than one character gives
            // more than n characters. For example, LeftPad("7", 3, "0") gives "007".
            n = n - str.Length;
            for (Int32 k = 0; k < n; k++)
                str = ch + str;
            return str;
        }
        public static void copy_string_array(ref String[] dst, String[] src, Int32 asize)
        {
            // dst is always replaced by a new array of asize elements. src must have at least
            // asize entries, and the strings themselves are shared.
            dst = new String[asize];
            for (Int32 k = 0; k < asize; k++)
                dst[k] = src[k];
        }
        /// Function   : 文字列からコメントと判定される "//" を除く
        /// Syntax     : public static String cut_comment(String str)
        /// \brief     : 文字列からコメントと判定される "//" を除く
        /// \param     : パラメータ  str　変更文字列
        /// \par       : 備考
        /// \retval    : 変更文字列
        //
        public static String cut_comment(String str)
        {
            Char[] c = str.ToCharArray();
            Int32 ssize = c.Length;
            // The result is the text before the first "//". For example, "a=1 // x" gives "a=1 ",
            // "//x" gives "", and a string with no "//" comes back unchanged.
            for (Int32 k = 0; k < ssize - 1; k++)
                if (c[k] == '/' && c[k + 1] == '/')
                {
                    c[k] = '\0';
                    String hn = new String(c);
                    hn = hn.Substring(0, k);
                    return hn;
                }

            return str;
        }
        /// Function   : 文字列から最後尾にある ' ' と '\t'
        /// Syntax     : public static String TrimReverse(String str)
        /// \brief     : 文字列から最後尾にある ' ' と '\t'
        /// \param     : パラメータ  str　変更文字列
        /// \par       : 備考
        /// \retval    : 変更文字列
        //
        public static String TrimReverse(String str)
        {
            Char[] c = str.ToCharArray();
            Int32 ssize = c.Length;
            Int32 act_size = ssize;

            // The scan stops at the first character from the end that is neither ' ' nor '\t'. "ab
            // \t" gives "ab", and an all-blank string gives "".
            for (Int32 k = ssize - 1; k >= 0; k--)
            {
                if (c[k] != ' ' && c[k] != '\t')
                    break;
                act_size = k;
            }

            str = str.Substring(0, act_size);
            return str;
        }
        public static Int32 get_num_value(String str, ref Int32 num)
        {
            num = 0;
            // On a parse failure num is 0 and ERR is returned. Nothing throws.
            return Int32.TryParse(str, out num) ? (int)GENERALTYPE.OK : (int)GENERALTYPE.ERR;
        }
    }
}
