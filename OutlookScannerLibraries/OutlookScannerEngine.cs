using System;

using OutlookLibraries;

namespace OutlookScannerLibraries
{
    /// <summary>
    /// Modes for the scanner to perform its restrictions
    /// </summary>
    public enum OutlookScanMode
    {
        /// <summary>
        /// Explicit values keep each mode's number fixed if members are reordered or new modes are
        /// added.
        /// </summary>
        Normal = 0,
        Demo = 1,
        Quick = 2
    }

    /// <summary>
    /// Delegate for our event handler for process queue start
    /// </summary>
    public delegate void ProcessQueueStartHandler(object sender, EventArgs args);
}
