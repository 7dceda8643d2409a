/*
 * Defines four tree-node check states with fixed integer values zero through three.
 */
using System.Windows.Forms;
using MetaDataExceptionManagement;

namespace MetaDataControls
{
    public enum TreeNodeCheckState
    {
        Checked = 0,
        Unchecked = 1,
        Indeterminate = 2,
        IndeterminateUnchecked = 3,
    }
}
