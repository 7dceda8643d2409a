// Stand-in for the item classes of the Outlook object model (Microsoft.Office.Interop.Outlook), which no
// package registry serves: the properties the program reads, kept by StoreItem in the item's file.
using System;
using Microsoft.Office.Interop.Outlook.StandIn;

namespace Microsoft.Office.Interop.Outlook
{
	public class MailItemClass : OfficeItem, MailItem
	{
		public MailItemClass() : base(OlObjectClass.olMail, "IPM.Note") {}

		public bool AlternateRecipientAllowed { get { return Get<bool>(); } set { Set(value); } }
		public bool AutoForwarded { get { return Get<bool>(); } set { Set(value); } }
		public string BCC { get { return Get<string>(); } set { Set(value); } }
		public string CC { get { return Get<string>(); } set { Set(value); } }
		public DateTime DeferredDeliveryTime { get { return Get<DateTime>(); } set { Set(value); } }
		public bool DeleteAfterSubmit { get { return Get<bool>(); } set { Set(value); } }
		public DateTime ExpiryTime { get { return Get<DateTime>(); } set { Set(value); } }
		public DateTime FlagDueBy { get { return Get<DateTime>(); } set { Set(value); } }
		public string FlagRequest { get { return Get<string>(); } set { Set(value); } }
		public int FlagStatus { get { return Get<int>(); } set { Set(value); } }
		public string HTMLBody { get { return Get<string>(); } set { Set(value); } }
		public bool OriginatorDeliveryReportRequested { get { return Get<bool>(); } set { Set(value); } }
		public bool ReadReceiptRequested { get { return Get<bool>(); } set { Set(value); } }
		public string ReceivedByEntryID { get { return Get<string>(); } set { Set(value); } }
		public string ReceivedByName { get { return Get<string>(); } set { Set(value); } }
		public string ReceivedOnBehalfOfEntryID { get { return Get<string>(); } set { Set(value); } }
		public string ReceivedOnBehalfOfName { get { return Get<string>(); } set { Set(value); } }
		public DateTime ReceivedTime { get { return Get<DateTime>(); } set { Set(value); } }
		public bool RecipientReassignmentProhibited { get { return Get<bool>(); } set { Set(value); } }
		public bool ReminderOverrideDefault { get { return Get<bool>(); } set { Set(value); } }
		public bool ReminderPlaySound { get { return Get<bool>(); } set { Set(value); } }
		public bool ReminderSet { get { return Get<bool>(); } set { Set(value); } }
		public string ReminderSoundFile { get { return Get<string>(); } set { Set(value); } }
		public DateTime ReminderTime { get { return Get<DateTime>(); } set { Set(value); } }
		public int RemoteStatus { get { return Get<int>(); } set { Set(value); } }
		public string ReplyRecipientNames { get { return Get<string>(); } set { Set(value); } }
		public string SenderName { get { return Get<string>(); } set { Set(value); } }
		public bool Sent { get { return Get<bool>(); } set { Set(value); } }
		public DateTime SentOn { get { return Get<DateTime>(); } set { Set(value); } }
		public string SentOnBehalfOfName { get { return Get<string>(); } set { Set(value); } }
		public bool Submitted { get { return Get<bool>(); } set { Set(value); } }
		public string To { get { return Get<string>(); } set { Set(value); } }
		public string VotingOptions { get { return Get<string>(); } set { Set(value); } }
		public string VotingResponse { get { return Get<string>(); } set { Set(value); } }
		public string SenderEmailAddress { get { return Get<string>(); } set { Set(value); } }
	}

	public class AppointmentItemClass : OfficeItem, AppointmentItem
	{
		public AppointmentItemClass() : base(OlObjectClass.olAppointment, "IPM.Appointment") {}

		public bool AllDayEvent { get { return Get<bool>(); } set { Set(value); } }
		public int BusyStatus { get { return Get<int>(); } set { Set(value); } }
		public int Duration { get { return Get<int>(); } set { Set(value); } }
		public DateTime End { get { return Get<DateTime>(); } set { Set(value); } }
		public bool IsOnlineMeeting { get { return Get<bool>(); } set { Set(value); } }
		public bool IsRecurring { get { return Get<bool>(); } set { Set(value); } }
		public string Location { get { return Get<string>(); } set { Set(value); } }
		public int MeetingStatus { get { return Get<int>(); } set { Set(value); } }
		public bool NetMeetingAutoStart { get { return Get<bool>(); } set { Set(value); } }
		public string NetMeetingOrganizerAlias { get { return Get<string>(); } set { Set(value); } }
		public string NetMeetingServer { get { return Get<string>(); } set { Set(value); } }
		public int NetMeetingType { get { return Get<int>(); } set { Set(value); } }
		public string OptionalAttendees { get { return Get<string>(); } set { Set(value); } }
		public string Organizer { get { return Get<string>(); } set { Set(value); } }
		public int RecurrenceState { get { return Get<int>(); } set { Set(value); } }
		public int ReminderMinutesBeforeStart { get { return Get<int>(); } set { Set(value); } }
		public bool ReminderOverrideDefault { get { return Get<bool>(); } set { Set(value); } }
		public bool ReminderPlaySound { get { return Get<bool>(); } set { Set(value); } }
		public bool ReminderSet { get { return Get<bool>(); } set { Set(value); } }
		public string ReminderSoundFile { get { return Get<string>(); } set { Set(value); } }
		public DateTime ReplyTime { get { return Get<DateTime>(); } set { Set(value); } }
		public string RequiredAttendees { get { return Get<string>(); } set { Set(value); } }
		public string Resources { get { return Get<string>(); } set { Set(value); } }
		public bool ResponseRequested { get { return Get<bool>(); } set { Set(value); } }
		public int ResponseStatus { get { return Get<int>(); } set { Set(value); } }
		public DateTime Start { get { return Get<DateTime>(); } set { Set(value); } }
		public string NetMeetingDocPathName { get { return Get<string>(); } set { Set(value); } }
		public string NetShowURL { get { return Get<string>(); } set { Set(value); } }
		public bool ConferenceServerAllowExternal { get { return Get<bool>(); } set { Set(value); } }
		public string ConferenceServerPassword { get { return Get<string>(); } set { Set(value); } }
	}

	public class ContactItemClass : OfficeItem, ContactItem
	{
		public ContactItemClass() : base(OlObjectClass.olContact, "IPM.Contact") {}

		public string Account { get { return Get<string>(); } set { Set(value); } }
		public DateTime Anniversary { get { return Get<DateTime>(); } set { Set(value); } }
		public string AssistantName { get { return Get<string>(); } set { Set(value); } }
		public string AssistantTelephoneNumber { get { return Get<string>(); } set { Set(value); } }
		public DateTime Birthday { get { return Get<DateTime>(); } set { Set(value); } }
		public string Business2TelephoneNumber { get { return Get<string>(); } set { Set(value); } }
		public string BusinessAddress { get { return Get<string>(); } set { Set(value); } }
		public string BusinessAddressCity { get { return Get<string>(); } set { Set(value); } }
		public string BusinessAddressCountry { get { return Get<string>(); } set { Set(value); } }
		public string BusinessAddressPostalCode { get { return Get<string>(); } set { Set(value); } }
		public string BusinessAddressPostOfficeBox { get { return Get<string>(); } set { Set(value); } }
		public string BusinessAddressState { get { return Get<string>(); } set { Set(value); } }
		public string BusinessAddressStreet { get { return Get<string>(); } set { Set(value); } }
		public string BusinessFaxNumber { get { return Get<string>(); } set { Set(value); } }
		public string BusinessHomePage { get { return Get<string>(); } set { Set(value); } }
		public string BusinessTelephoneNumber { get { return Get<string>(); } set { Set(value); } }
		public string CallbackTelephoneNumber { get { return Get<string>(); } set { Set(value); } }
		public string CarTelephoneNumber { get { return Get<string>(); } set { Set(value); } }
		public string Children { get { return Get<string>(); } set { Set(value); } }
		public string CompanyAndFullName { get { return Get<string>(); } set { Set(value); } }
		public string CompanyLastFirstNoSpace { get { return Get<string>(); } set { Set(value); } }
		public string CompanyLastFirstSpaceOnly { get { return Get<string>(); } set { Set(value); } }
		public string CompanyMainTelephoneNumber { get { return Get<string>(); } set { Set(value); } }
		public string CompanyName { get { return Get<string>(); } set { Set(value); } }
		public string ComputerNetworkName { get { return Get<string>(); } set { Set(value); } }
		public string CustomerID { get { return Get<string>(); } set { Set(value); } }
		public string Department { get { return Get<string>(); } set { Set(value); } }
		public string Email1Address { get { return Get<string>(); } set { Set(value); } }
		public string Email1AddressType { get { return Get<string>(); } set { Set(value); } }
		public string Email1DisplayName { get { return Get<string>(); } set { Set(value); } }
		public string Email1EntryID { get { return Get<string>(); } set { Set(value); } }
		public string Email2Address { get { return Get<string>(); } set { Set(value); } }
		public string Email2AddressType { get { return Get<string>(); } set { Set(value); } }
		public string Email2DisplayName { get { return Get<string>(); } set { Set(value); } }
		public string Email2EntryID { get { return Get<string>(); } set { Set(value); } }
		public string Email3Address { get { return Get<string>(); } set { Set(value); } }
		public string Email3AddressType { get { return Get<string>(); } set { Set(value); } }
		public string Email3DisplayName { get { return Get<string>(); } set { Set(value); } }
		public string Email3EntryID { get { return Get<string>(); } set { Set(value); } }
		public string FileAs { get { return Get<string>(); } set { Set(value); } }
		public string FirstName { get { return Get<string>(); } set { Set(value); } }
		public string FTPSite { get { return Get<string>(); } set { Set(value); } }
		public string FullName { get { return Get<string>(); } set { Set(value); } }
		public string FullNameAndCompany { get { return Get<string>(); } set { Set(value); } }
		public int Gender { get { return Get<int>(); } set { Set(value); } }
		public string GovernmentIDNumber { get { return Get<string>(); } set { Set(value); } }
		public string Hobby { get { return Get<string>(); } set { Set(value); } }
		public string Home2TelephoneNumber { get { return Get<string>(); } set { Set(value); } }
		public string HomeAddress { get { return Get<string>(); } set { Set(value); } }
		public string HomeAddressCity { get { return Get<string>(); } set { Set(value); } }
		public string HomeAddressCountry { get { return Get<string>(); } set { Set(value); } }
		public string HomeAddressPostalCode { get { return Get<string>(); } set { Set(value); } }
		public string HomeAddressPostOfficeBox { get { return Get<string>(); } set { Set(value); } }
		public string HomeAddressState { get { return Get<string>(); } set { Set(value); } }
		public string HomeAddressStreet { get { return Get<string>(); } set { Set(value); } }
		public string HomeFaxNumber { get { return Get<string>(); } set { Set(value); } }
		public string HomeTelephoneNumber { get { return Get<string>(); } set { Set(value); } }
		public string Initials { get { return Get<string>(); } set { Set(value); } }
		public string InternetFreeBusyAddress { get { return Get<string>(); } set { Set(value); } }
		public string ISDNNumber { get { return Get<string>(); } set { Set(value); } }
		public string JobTitle { get { return Get<string>(); } set { Set(value); } }
		public bool Journal { get { return Get<bool>(); } set { Set(value); } }
		public string Language { get { return Get<string>(); } set { Set(value); } }
		public string LastFirstAndSuffix { get { return Get<string>(); } set { Set(value); } }
		public string LastFirstNoSpace { get { return Get<string>(); } set { Set(value); } }
		public string LastFirstNoSpaceCompany { get { return Get<string>(); } set { Set(value); } }
		public string LastFirstSpaceOnly { get { return Get<string>(); } set { Set(value); } }
		public string LastFirstSpaceOnlyCompany { get { return Get<string>(); } set { Set(value); } }
		public string LastName { get { return Get<string>(); } set { Set(value); } }
		public string LastNameAndFirstName { get { return Get<string>(); } set { Set(value); } }
		public string MailingAddress { get { return Get<string>(); } set { Set(value); } }
		public string MailingAddressCity { get { return Get<string>(); } set { Set(value); } }
		public string MailingAddressCountry { get { return Get<string>(); } set { Set(value); } }
		public string MailingAddressPostalCode { get { return Get<string>(); } set { Set(value); } }
		public string MailingAddressPostOfficeBox { get { return Get<string>(); } set { Set(value); } }
		public string MailingAddressState { get { return Get<string>(); } set { Set(value); } }
		public string MailingAddressStreet { get { return Get<string>(); } set { Set(value); } }
		public string ManagerName { get { return Get<string>(); } set { Set(value); } }
		public string MiddleName { get { return Get<string>(); } set { Set(value); } }
		public string MobileTelephoneNumber { get { return Get<string>(); } set { Set(value); } }
		public string NetMeetingAlias { get { return Get<string>(); } set { Set(value); } }
		public string NetMeetingServer { get { return Get<string>(); } set { Set(value); } }
		public string NickName { get { return Get<string>(); } set { Set(value); } }
		public string OfficeLocation { get { return Get<string>(); } set { Set(value); } }
		public string OrganizationalIDNumber { get { return Get<string>(); } set { Set(value); } }
		public string OtherAddress { get { return Get<string>(); } set { Set(value); } }
		public string OtherAddressCity { get { return Get<string>(); } set { Set(value); } }
		public string OtherAddressCountry { get { return Get<string>(); } set { Set(value); } }
		public string OtherAddressPostalCode { get { return Get<string>(); } set { Set(value); } }
		public string OtherAddressPostOfficeBox { get { return Get<string>(); } set { Set(value); } }
		public string OtherAddressState { get { return Get<string>(); } set { Set(value); } }
		public string OtherAddressStreet { get { return Get<string>(); } set { Set(value); } }
		public string OtherFaxNumber { get { return Get<string>(); } set { Set(value); } }
		public string OtherTelephoneNumber { get { return Get<string>(); } set { Set(value); } }
		public string PagerNumber { get { return Get<string>(); } set { Set(value); } }
		public string PersonalHomePage { get { return Get<string>(); } set { Set(value); } }
		public string PrimaryTelephoneNumber { get { return Get<string>(); } set { Set(value); } }
		public string Profession { get { return Get<string>(); } set { Set(value); } }
		public string RadioTelephoneNumber { get { return Get<string>(); } set { Set(value); } }
		public string ReferredBy { get { return Get<string>(); } set { Set(value); } }
		public int SelectedMailingAddress { get { return Get<int>(); } set { Set(value); } }
		public string Spouse { get { return Get<string>(); } set { Set(value); } }
		public string Suffix { get { return Get<string>(); } set { Set(value); } }
		public string TelexNumber { get { return Get<string>(); } set { Set(value); } }
		public string Title { get { return Get<string>(); } set { Set(value); } }
		public string TTYTDDTelephoneNumber { get { return Get<string>(); } set { Set(value); } }
		public string User1 { get { return Get<string>(); } set { Set(value); } }
		public string User2 { get { return Get<string>(); } set { Set(value); } }
		public string User3 { get { return Get<string>(); } set { Set(value); } }
		public string User4 { get { return Get<string>(); } set { Set(value); } }
		public string UserCertificate { get { return Get<string>(); } set { Set(value); } }
		public string WebPage { get { return Get<string>(); } set { Set(value); } }
		public string YomiCompanyName { get { return Get<string>(); } set { Set(value); } }
		public string YomiFirstName { get { return Get<string>(); } set { Set(value); } }
		public string YomiLastName { get { return Get<string>(); } set { Set(value); } }
		public string LastFirstNoSpaceAndSuffix { get { return Get<string>(); } set { Set(value); } }
		public string IMAddress { get { return Get<string>(); } set { Set(value); } }
	}

	public class JournalItemClass : OfficeItem, JournalItem
	{
		public JournalItemClass() : base(OlObjectClass.olJournal, "IPM.Activity") {}

		public string ContactNames { get { return Get<string>(); } set { Set(value); } }
		public bool DocPosted { get { return Get<bool>(); } set { Set(value); } }
		public bool DocPrinted { get { return Get<bool>(); } set { Set(value); } }
		public bool DocRouted { get { return Get<bool>(); } set { Set(value); } }
		public bool DocSaved { get { return Get<bool>(); } set { Set(value); } }
		public int Duration { get { return Get<int>(); } set { Set(value); } }
		public DateTime End { get { return Get<DateTime>(); } set { Set(value); } }
		public DateTime Start { get { return Get<DateTime>(); } set { Set(value); } }
		public string Type { get { return Get<string>(); } set { Set(value); } }
	}

	public class TaskItemClass : OfficeItem, TaskItem
	{
		public TaskItemClass() : base(OlObjectClass.olTask, "IPM.Task") {}

		public int ActualWork { get { return Get<int>(); } set { Set(value); } }
		public string CardData { get { return Get<string>(); } set { Set(value); } }
		public bool Complete { get { return Get<bool>(); } set { Set(value); } }
		public string ContactNames { get { return Get<string>(); } set { Set(value); } }
		public string Contacts { get { return Get<string>(); } set { Set(value); } }
		public DateTime DateCompleted { get { return Get<DateTime>(); } set { Set(value); } }
		public int DelegationState { get { return Get<int>(); } set { Set(value); } }
		public string Delegator { get { return Get<string>(); } set { Set(value); } }
		public DateTime DueDate { get { return Get<DateTime>(); } set { Set(value); } }
		public bool IsRecurring { get { return Get<bool>(); } set { Set(value); } }
		public int Ordinal { get { return Get<int>(); } set { Set(value); } }
		public string Owner { get { return Get<string>(); } set { Set(value); } }
		public int Ownership { get { return Get<int>(); } set { Set(value); } }
		public int PercentComplete { get { return Get<int>(); } set { Set(value); } }
		public bool ReminderOverrideDefault { get { return Get<bool>(); } set { Set(value); } }
		public bool ReminderPlaySound { get { return Get<bool>(); } set { Set(value); } }
		public bool ReminderSet { get { return Get<bool>(); } set { Set(value); } }
		public string ReminderSoundFile { get { return Get<string>(); } set { Set(value); } }
		public DateTime ReminderTime { get { return Get<DateTime>(); } set { Set(value); } }
		public int ResponseState { get { return Get<int>(); } set { Set(value); } }
		public string Role { get { return Get<string>(); } set { Set(value); } }
		public string SchedulePlusPriority { get { return Get<string>(); } set { Set(value); } }
		public DateTime StartDate { get { return Get<DateTime>(); } set { Set(value); } }
		public int Status { get { return Get<int>(); } set { Set(value); } }
		public string StatusOnCompletionRecipients { get { return Get<string>(); } set { Set(value); } }
		public string StatusUpdateRecipients { get { return Get<string>(); } set { Set(value); } }
		public bool TeamTask { get { return Get<bool>(); } set { Set(value); } }
		public int TotalWork { get { return Get<int>(); } set { Set(value); } }
	}

	public class NoteItemClass : StoreItem, NoteItem
	{
		public NoteItemClass() : base(OlObjectClass.olNote, "IPM.StickyNote") {}

		public int Color { get { return Get<int>(); } set { Set(value); } }
		public int Height { get { return Get<int>(); } set { Set(value); } }
		public int Left { get { return Get<int>(); } set { Set(value); } }
		public int Top { get { return Get<int>(); } set { Set(value); } }
		public int Width { get { return Get<int>(); } set { Set(value); } }
	}

	public class MeetingItemClass
	{
	}
}
