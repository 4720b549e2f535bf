/*
 * Numbers object kinds and, separately for each kind, its attribute codes, all with the same
 * values as the like-named constants in class_const.
 */
namespace CYVADOR
{
    public class S14_CONST
    {

        public const int OBJ_ControlJob = 0;
        public const int OBJ_Carrier    = 1;
        public const int OBJ_Substrate  = 2;

        public const int ATTR_CJ_State  = 0;

        /// <summary>
        /// Attribute codes restart at 0 for each object kind, so a code only identifies an
        /// attribute when paired with an OBJ_ value.
        /// </summary>
        public const int ATTR_CarIdStatus       = 0;
        public const int ATTR_CarAccessStatus   = 1;
        public const int ATTR_CarSlotMapStatus  = 2;
        public const int ATTR_CarlocationID     = 3;

        public const int ATTR_SubstIdStatus     = 0;
        public const int ATTR_SubstLocId        = 1;
        public const int ATTR_SubstMid          = 2;


    }
}
