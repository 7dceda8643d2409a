using System;
using System.Data;
using Outlook = Microsoft.Office.Interop.Outlook;

namespace OutlookLibraries
{
    /// <summary>
    /// The other part of OutlookConnection: opening and closing the connection to Outlook.
    /// </summary>
    public partial class OutlookConnection
    {
        /// <summary>
        /// Starts Outlook when no application was handed in, and logs on to its MAPI namespace
        /// with the profile, password, dialog and session settings the constructors stored. An
        /// open connection is left as it is.
        /// </summary>
        public void Open()
        {
            try
            {
                if (IsOpen())
                {
                    return;
                }

                if (outlookApp == null)
                {
                    outlookApp = new Outlook.ApplicationClass();
                }

                outlookNameSpace = outlookApp.GetNamespace("MAPI");
                outlookNameSpace.Logon(outlookProfile, outlookPassword, outlookShowDialog, outlookStartSession);
                outlookState = ConnectionState.Open;
            }
            catch (Exception e)
            {
                MetaDataExceptionManagement.ExceptionHandler.HandleMethodException("Error opening outlook connection", e);
                throw e;
            }
        }

        /// <summary>
        /// Closes the connection; only with releaseOutlook are the namespace and the application
        /// let go as well, so that the next Open logs on again to the same application otherwise.
        /// </summary>
        public void Close(bool releaseOutlook)
        {
            try
            {
                if (releaseOutlook)
                {
                    OutlookUtilityLibrary.ReleaseComObject(outlookNameSpace);
                    outlookNameSpace = null;
                    OutlookUtilityLibrary.ReleaseComObject(outlookApp);
                    outlookApp = null;
                }

                outlookState = ConnectionState.Closed;
            }
            catch (Exception e)
            {
                MetaDataExceptionManagement.ExceptionHandler.HandleMethodException("Error closing outlook connection", e);
                throw e;
            }
        }
    }
}
