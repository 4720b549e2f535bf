/*
 * Shows modal dialogs: a text prompt that returns a result code and the entered text, and an
 * OK/Cancel confirmation.
 */
using CYVADOR;
using System.Windows.Forms;

namespace PrinoRix
{
class dlg_id
{
	public static int DlgBox(string tit,string inst,
		                        string msg, ref string newmsg)
	{
		using (formDLG fDlg = new formDLG())
		{
			fDlg.setCaption(tit);
			fDlg.setLabCap(inst);
			fDlg.setMsg(msg);
			// ShowDialog blocks until the form closes; newmsg and result are read afterwards,
			// before using disposes the form.
			fDlg.ShowDialog();
			newmsg = fDlg.newmsg;
			return fDlg.result;
		}
	}
	
	public static bool DlgConfirm(string tit,string inst )
	{

		using (formDlgOkCancel fDlg = new formDlgOkCancel())
		{
			fDlg.caption = tit;
			fDlg.message = inst;
			fDlg.ShowDialog();
		
			return formDlgOkCancel.result;
		}
	}

	
}
}
