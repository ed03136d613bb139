// Stand-in for the driver library as the Visual Basic programs import it: the same meIDS class
// under their namespace, and a module with the constants they name.
using Microsoft.VisualBasic.CompilerServices;

namespace Meilhaus.ME_iDS
{
    public class meIDS : meIDS_CS.meIDS
    {
        protected meIDS() { }
    }

    [StandardModule]
    public static class Constants
    {
        public const int ME_IDS_NOTOPENED = -1;
        public const int ME_ERRNO_SUCCESS = meIDS.ME_ERRNO_SUCCESS;
    }
}
