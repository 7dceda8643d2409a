/*
 * Serializable struct that wraps an array of Google result rows so they travel as one value.
 */
using System;
using GoogleSearchLibraries;

namespace MetaDataForms
{
    [Serializable]
    public struct GoogleSelectedClipboardCollection
    {
        public GoogleResults.GoogleResultRow[] SelectedRows;
    }
}
