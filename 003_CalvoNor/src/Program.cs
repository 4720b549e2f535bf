/*
 * Starts the application. It turns on visual styles before any form exists, then runs formMain as
 * the main form, whose closing ends the program.
 */
using System;
using System.Windows.Forms;

namespace CalvoNor
{
    static class Program
    {
        /// <summary>
        /// 装置管理変数情報定義の設定・編集：formMain から formVConf を開く
        /// </summary>
        [STAThread]
        static void Main()
        {
            Application.EnableVisualStyles();
            Application.SetCompatibleTextRenderingDefault(false);
            Application.Run(new formMain());
        }
    }
}
