/*
 * Declares the disp_s3f35 class, which has no members.
 */
using CYVADOR;

namespace PrinoRix
{
class disp_s3f35
{
	
	

}

}
