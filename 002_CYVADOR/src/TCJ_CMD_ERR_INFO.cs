/*
 * Holds a command's ack result code with optional error details and copies them between instances.
 * Details exist only when error text is supplied; clear zeroes the code and releases the details,
 * and Dispose runs clear once.
 */
using System;


namespace CYVADOR
{
  public class TCJ_CMD_ERR_INFO : IDisposable
  {		
    public int acka;  // ack분석결과(0,1,2)
    public TERR_INFO rsp_info;

		private bool disposed = false;

    public TCJ_CMD_ERR_INFO()
    {
    }

    ~TCJ_CMD_ERR_INFO()
    {
      Dispose();
    }

    public void Dispose()
    {
      if (!this.disposed)
      {
        this.clear();
        GC.SuppressFinalize(this);
        this.disposed=true;
      }
    }

    public void clear()
    {
      acka = 0;

      if (rsp_info != null)
      {
        rsp_info.clear();
        rsp_info = null;
      }
    }

    public void set_acka(int acka)
    {
      this.acka = acka;

    }
    public void set_acka_err(int acka, int err_code, string err_text)
    {
      this.acka = acka;
      // With null err_text any earlier rsp_info is kept, not reset.
      if (err_text != null)
      {
        rsp_info = new TERR_INFO();
        rsp_info.errcode = err_code;
        rsp_info.errtext = err_text;
      }
    }

    // src_info → dst_info로 복사.
    public static int copy(ref TCJ_CMD_ERR_INFO dst_info, TCJ_CMD_ERR_INFO src_info)
    {
      int iret = 0;

      // Returns -1 only for a null source, otherwise 0; a null destination is created through the
      // ref parameter.
      if (src_info == null) return(-1);

      if (dst_info == null) dst_info = new TCJ_CMD_ERR_INFO();

      dst_info.acka = src_info.acka;

      // The destination gets its own TERR_INFO; without source error text it keeps its old
      // details.
      if (src_info.rsp_info != null)
      {
        if (src_info.rsp_info.errtext != null)
        {
          dst_info.rsp_info = new TERR_INFO();
          dst_info.rsp_info.errcode = src_info.rsp_info.errcode;
          dst_info.rsp_info.errtext = src_info.rsp_info.errtext;
        }
      }

      return(iret);
    }
  }
}
