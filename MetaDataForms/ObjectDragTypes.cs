/*
 * Bit-flag enum of draggable object kinds, where each member is a distinct power of two so kinds
 * combine with | and test with &. For example, MetaDataCompany | MetaDataPerson = 3, and None (0)
 * means no kind.
 */
using System;

namespace MetaDataForms
{
    [Flags]
    public enum ObjectDragTypes
    {
        None = 0,

        /// <summary>
        /// Values double from here on, one bit per kind up to bit 29.
        /// </summary>
        MetaDataCompany = 1,

        MetaDataPerson = 2,

        MetaDataFolder = 4,

        MetaDataDate = 8,

        ACTFolder = 16,

        ACTCompany = 32,

        ACTPerson = 64,

        ACTActivity = 128,

        ACTNote = 256,

        OutlookFolder = 512,

        OutlookMail = 1024,

        OutlookNote = 2048,

        OutlookJournal = 4096,

        OutlookAppt = 8192,

        OutlookContact = 16384,

        OutlookTask = 32768,

        FileFolder = 65536,

        FileObject = 131072,

        MetaDataAttr = 262144,

        MetaDataDirectory = 524288,

        MetaDataApplication = 1048576,

        MetaDataEmailAddress = 2097152,

        MetaDataYear = 4194304,

        MetaDataDay = 8388608,

        MetaDataMonth = 16777216,

        MetaDataGrouping = 33554432,

        MetaDataProject = 67108864,

        MetaDataWebsite = 134217728,

        MetaDataNews = 268435456,

        /// <summary>
        /// 0x20000000 is 536870912, twice News, and still below the int sign bit.
        /// </summary>
        GoogleSearchItem = 0x20000000
    }
}
