/*
 * Shows a modal open-file dialog preset with a name, folder, title and filter, and returns the
 * chosen path, or "" on cancel. The process working directory is saved before the dialog and
 * restored after it.
 */
using System.IO;
using System.Windows.Forms;

namespace CalvoNor
{
    class class_dialog
    {
        public static string open_dlg(
          string fname,
          string dir,
          string title,
          string filter)
        {
            string currdir = Directory.GetCurrentDirectory();
           
            OpenFileDialog openFileDialog = new OpenFileDialog();
            string filename = "";

            openFileDialog.Title = title;
            openFileDialog.InitialDirectory = dir;
            openFileDialog.FileName = fname;
            openFileDialog.Filter = filter;

            if (openFileDialog.ShowDialog() == DialogResult.OK)
                filename = openFileDialog.FileName;

            openFileDialog.Dispose();

            Directory.SetCurrentDirectory(currdir);

            return filename;
        }
    }
}
