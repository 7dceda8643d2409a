/*
 * Bit-flag enum of folder kinds with powers of two from 1 to 4096, so one value can hold several
 * kinds; for example, Calendar | Email = 18.
 */
using System;

namespace MetaDataForms
{
    [Flags]
    public enum VirtualFolders
    {
        None = 0,

        Applications = 1,

        Calendar = 2,

        Companies = 4,

        Contacts = 8,

        Email = 16,

        Keywords = 32,

        Websites = 64,

        Folders = 128,

        Grouping = 256,

        Project = 512,

        Workspace = 1024,

        OutlookItems = 2048,

        News = 4096
    }
}
