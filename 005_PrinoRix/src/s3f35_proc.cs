using CYVADOR;

namespace PrinoRix
{
    /// <summary>
    /// This class only holds a logging helper and handles no message.
    /// </summary>
    class s3f35_proc
    {
        //------------------------------------------------------------------
        private static void OutLog(string str)
        {
            DshLog.log(str + "\n");
        }
      
    }
}
