/*
 * Implements FenvaRix.__RenvaliaCRWrapper and keeps the AxRenvaliaCRWrapper it was constructed
 * with.
 */
namespace AxFenvaRix
{
	using System.Drawing.Design;
	using System.Runtime.InteropServices;
	using System.Security.Permissions;
	using System.Windows.Forms;
	using System.Windows.Forms.Design;
	using System.Windows.Forms.Layout;

	/// <summary>
	/// ClassInterfaceType.None stops COM from generating a class interface, so COM clients see only
	/// the implemented interfaces.
	/// </summary>
	[ClassInterface(ClassInterfaceType.None)]
	public class AxRenvaliaCRWrapperEventMulticaster : FenvaRix.__RenvaliaCRWrapper
	{
        /// <summary>
        /// Assigned only in the constructor and never checked for null.
        /// </summary>
        private AxRenvaliaCRWrapper parent;

        public AxRenvaliaCRWrapperEventMulticaster(AxRenvaliaCRWrapper parent)
        {
            this.parent = parent;
        }
    }
}
