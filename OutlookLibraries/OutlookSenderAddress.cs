namespace OutlookLibraries
{
	/// <summary>
	/// OutlookSenderAddress:	Represents Outlook Sender Address Information
	/// </summary>
	public struct OutlookSenderAddress
	{
        /// <summary>
        /// Name as displayed, apart from the raw address.
        /// </summary>
        public string   Name;
        public string   Address;
   	}
}
