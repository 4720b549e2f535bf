/*
 * Declares an empty internal class with no fields, methods or behavior.
 */
using System.Windows.Forms;

namespace CYVADOR
{
    class HsmsLibPlaceholder
    {
    }
}
