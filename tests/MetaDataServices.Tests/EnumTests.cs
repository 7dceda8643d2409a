using System;
using MetaDataServices;
using Xunit;

namespace MetaDataServices.Tests
{
	public class EnumTests
	{
		// Every attribute type can be stored and listed: its name finds its MDAttr_ folder type
		// (MetaDataVirtualFolder, CreateCategoryFolderFromName) and its MDFolder_…_Attributes
		// folder type (CreateCategoryFolder), and it has a display name for the folder label.
		[Fact]
		public void EveryAttributeTypeResolvesTheFolderCreatorsNamePatterns()
		{
			foreach (MetaDataAttr.AttrTypes attrType in Enum.GetValues(typeof(MetaDataAttr.AttrTypes)))
			{
				string name = Enum.GetName(typeof(MetaDataAttr.AttrTypes), attrType);
				MetaDataVirtualFolder folder = new MetaDataVirtualFolder("name", "attr", "index", name);
				Assert.Equal(("MDAttr_" + name).ToUpper(), folder.FolderType.ToString().ToUpper());
				Assert.NotNull(MetaDataAttr.GetAttrTypeDisplayName(attrType));
				if (attrType != MetaDataAttr.AttrTypes.None && attrType != MetaDataAttr.AttrTypes.NONE)
				{
					Enum.Parse(typeof(MetaDataFolderType), "MDFolder_" + name + "_Attributes", true);
				}
			}
			foreach (string group in new string[] {"Project", "Person", "Company", "Grouping", "PROJECT", "PERSON", "COMPANY", "GROUPING"})
			{
				Enum.Parse(typeof(MetaDataFolderType), "MDAttr_" + group + "_Directory", true);
			}
		}

		// Attribute types are stored by name and folder types are matched by name (icons, item
		// types), so the names added for the other parts must not take over an existing member's
		// name; an upper-case twin stored by name reads back as the existing member.
		[Fact]
		public void ExistingMembersKeepTheirNames()
		{
			string[] attrTypes = {"None", "Directory", "Year", "Month", "Day", "Application", "EmailAddress", "News", "Website", "Company", "Grouping", "Project", "Person"};
			foreach (string name in attrTypes)
			{
				MetaDataAttr.AttrTypes attrType = (MetaDataAttr.AttrTypes)Enum.Parse(typeof(MetaDataAttr.AttrTypes), name);
				Assert.Equal(name, new MetaDataAttr("id", "attr", attrType).AttrTypeString);
				if (Enum.IsDefined(typeof(MetaDataAttr.AttrTypes), name.ToUpper()))
				{
					Assert.Equal(attrType, new MetaDataAttr("id", "attr", name.ToUpper()).AttrType);
				}
			}
			foreach (string name in new string[] {"OS_Directory", "Outlook_Year", "ACT_Company", "ACT_Notes", "MAPI_Inbox", "MDSpecial_Calendar", "MDSpecial_Workspace", "MDDate_Yesterday", "MDFolder_Day_Attributes", "MDAttr_Project_Attributes"})
			{
				object folderType = Enum.Parse(typeof(MetaDataFolderType), name);
				Assert.Equal(name, Enum.GetName(typeof(MetaDataFolderType), folderType));
			}
		}

		// Only nodes below FolderContainer get no list handler: every source band stays below it,
		// every internal kind above it.
		[Fact]
		public void FolderContainerSeparatesSourceFoldersFromInternalKinds()
		{
			Assert.True(MetaDataFolderType.MAPI_Day < MetaDataFolderType.FolderContainer);
			Assert.True(MetaDataFolderType.SimpleMapiMessageFolder < MetaDataFolderType.FolderContainer);
			Assert.True(MetaDataFolderType.MDAttr_Project_Attributes > MetaDataFolderType.FolderContainer);
			Assert.True(MetaDataFolderType.MDSpecial_Start > MetaDataFolderType.FolderContainer);
		}
	}
}
