/*
 * Pairs an attribute id string with its integer index.
 */
namespace CYVADOR
{
    public class TOBJ_ATTR
    {
        public string   id;
        public int      index;
    }

}
