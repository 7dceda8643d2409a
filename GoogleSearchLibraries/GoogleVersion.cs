/*
 * Lists the search back ends; DesktopVersion is an alias of OriginalVersion.
 */
using MetaDataExceptionManagement;
using mshtml;
using Microsoft.Win32;

namespace GoogleSearchLibraries
{
    public enum GoogleVersion {
        OriginalVersion, 
        APIVersion,
        DesktopVersion = OriginalVersion
    }
}
