/*
 * Builds a stored virtual folder tree in the metadata store. A start folder sits under "ROOT" and
 * holds a keyword alphabet, one category folder per attribute type, a workspace and a calendar;
 * contact and company folders are filled from attributes already indexed in the database.
 * CreateMetaDataFolders drives the whole build and reports progress through the events at the end:
 * a start event with the planned count, message and group events along the way, and a finish event
 * with the count actually processed. Errors end the run through HandleThreadError instead of
 * escaping to the caller. The Person pass must run before the Company pass, because it fills a
 * table of contact ids that the company pass reads. AddGroup, UpdateGroup and AutoGroups add or
 * retype single group, project, contact or company folders under the named root folders, while
 * CheckGroup looks up the stored type of a name.
 */
using System;
using System.IO;
using System.Runtime.Remoting;
using System.Collections;
using System.Management;
using Microsoft.ApplicationBlocks.ExceptionManagement;
using MetaDataExceptionManagement;


namespace MetaDataServices
{
	/// <summary>
	/// Builds the virtual folder tree under a "Jalrolio" start folder and reports progress through
	/// the events declared below. It can also add or retype single groups and add preset group sets
	/// by business area.
	/// </summary>
	public class MetaDataFolderCreate
	{
		/// <summary>
		/// Store used for lookups, direct inserts and deletes, and root-flag updates; never null
		/// once the constructor has finished.
		/// </summary>
		MetaDatabase db = null;
		/// <summary>
		/// Manager through which folders, attributes and indexes are created and linked; never null
		/// once the constructor has finished.
		/// </summary>
		MetaDataManager dataMgr = null;
		/// <summary>
		/// True only when the constructor received a non-empty groupTypes array; makes
		/// CreateMetaDataFolders call AutoGroups near its end.
		/// </summary>
		bool buildGroups = false;
		/// <summary>
		/// Preset group set names handed to AutoGroups(string[]); left null when buildGroups is
		/// false.
		/// </summary>
		string[] groups = null;

		/// <summary>
		/// Chains to the full constructor with no group types, so CreateMetaDataFolders adds no
		/// preset groups.
		/// </summary>
		public MetaDataFolderCreate(MetaDatabase mydb, MetaDataManager dataManager) : this( mydb, dataManager, null)
		{
		}

		/// <summary>
		/// Checks both required collaborators and decides whether preset groups will be built. A
		/// null mydb or dataManager throws ArgumentNullException, which the catch publishes and
		/// rethrows; a null or empty groupTypes just leaves buildGroups false.
		/// </summary>
		public MetaDataFolderCreate(MetaDatabase mydb, MetaDataManager dataManager, string[] groupTypes)
		{

			try
			{
				if (mydb == null)
				{
					throw new System.ArgumentNullException("mydb");
				}
		
				if (dataManager == null)
				{
					throw new System.ArgumentNullException("dataManager");
				}

				this.db = mydb;
				this.dataMgr = dataManager;
				
				// GetLength(0) is the array length, so both null and a zero-length array count as
				// no groups.
				if (groupTypes != null && groupTypes.GetLength(0) > 0)
				{
					this.buildGroups = true;
					this.groups = groupTypes;
				}
				else
				{
					this.buildGroups = false;
				}

			}
			catch (Exception exc)
			{
				ExceptionManager.Publish(new ApplicationException("Error creating new meta data folder create", exc));
				// Rethrowing makes construction fail for the caller after the error has been
				// published.
				throw exc;
			}
		}

		/// <summary>
		/// Runs the build in a fixed order: start folder, keyword alphabet, one pass per entry of
		/// attrTypes, workspace, calendar, then optional preset groups. Any exception ends the
		/// build and goes to HandleThreadError without being rethrown, so callers learn of failure
		/// only through the published error and the ThreadError event. Folders created before the
		/// failure stay in place.
		/// </summary>
		public void CreateMetaDataFolders()
		{
			try
			{
				// Preferences are read once up front; only the Application pass uses them, for its
				// list of file include groups.
				MetaDataPref prefs = MetaDataPref.GetMetaDataPref();

				// Incremented as folders are created along the way; its final value is what
				// FolderFinishedScanArgs reports.
				int itemsProcessed = 0;
				int numberOfItemsToProcess = 0;
				
				// Order matters: Person comes before Company, so the contact table ht is already
				// filled when the Company pass checks it.
				MetaDataAttr.AttrTypes[] attrTypes = new MetaDataAttr.AttrTypes[] {MetaDataAttr.AttrTypes.Person, MetaDataAttr.AttrTypes.Company, MetaDataAttr.AttrTypes.EmailAddress, MetaDataAttr.AttrTypes.Website, MetaDataAttr.AttrTypes.Directory, MetaDataAttr.AttrTypes.Grouping, MetaDataAttr.AttrTypes.Project, MetaDataAttr.AttrTypes.Application, MetaDataAttr.AttrTypes.News};

				// Planned step count announced to listeners: three fixed steps plus one per
				// attribute type, so 3 + 9 = 12 with the array above.
				numberOfItemsToProcess = 3 + attrTypes.GetLength(0);

				if (this.FolderScanStart != null)
				{
					FolderStartScanArgs fsarg = new FolderStartScanArgs(numberOfItemsToProcess);
					this.FolderScanStart(this, fsarg);
				}
				
				
				TriggerItemScanEvent("Creating Jalrolio folder...");
				
				// The start folder has type MDSpecial_Start and index id "START"; later top-level
				// folders go beneath it, and it is itself attached under "ROOT".
				MetaDataFolder rootFolder = dataMgr.CreateFolder("Jalrolio", MetaDataFolderType.MDSpecial_Start, "START");
				
				itemsProcessed++;

				dataMgr.AttachSubFolderToFolder("ROOT", rootFolder.FolderId);
				
				TriggerItemScanEvent("Creating Keywords folder...");
				
				// Keywords receives one single-letter child for each letter A to Z.
				MetaDataFolder keywordsFolder = dataMgr.CreateFolder("Keywords", MetaDataFolderType.MDSpecial_Keywords, "KEYWORD");

				itemsProcessed++;

				dataMgr.AttachSubFolderToFolder(rootFolder.FolderId, keywordsFolder.FolderId);

				// 'A' is 65, so end is 90 ('Z'); the inclusive loop yields 26 letters, matching
				// the count sent to TriggerItemGroupScanEvent.
				int start = (int)'A';
				int end = start + 25;

				TriggerItemGroupScanEvent(26);

				for (int count = start; count <= end; count++)
				{
					char display = Convert.ToChar(count);
					string displayString = Char.ToString(display);

					TriggerItemScanEvent("Creating Alphabetical folder " + displayString + "...");

					// The folder type is the enum member named "MDAlpha_" plus the letter, e.g.
					// "MDAlpha_Q" for Q. Parsing ignores case, and a missing member throws, which
					// ends the whole build.
					MetaDataFolderType mdft = (MetaDataFolderType)Enum.Parse(typeof(MetaDataFolderType), "MDAlpha_" + displayString, true);

					// Letter folders use index id "ROOT" rather than an index of their own.
					MetaDataFolder mdfolder = dataMgr.CreateFolder(displayString, mdft, "ROOT");


					itemsProcessed++;

					dataMgr.AttachSubFolderToFolder(keywordsFolder.FolderId, mdfolder.FolderId);
				}

				if (this.FolderItemGroupScanFinish != null)
				{
					this.FolderItemGroupScanFinish(this, EventArgs.Empty);
				}

				// Shared between passes. The Person pass maps each contact's AttrId to {FolderId,
				// IndexId, FolderName}; the Company pass uses only the keys, to tell which related
				// people already have a contact folder.
				Hashtable ht = new Hashtable(1000);

				int numberOfAttrTypes = attrTypes.GetLength(0);

				foreach (MetaDataAttr.AttrTypes attrType in attrTypes)
				{
					switch (attrType)
					{
						case MetaDataAttr.AttrTypes.Company:
						
							TriggerItemScanEvent("Creating Company folders...");
							// Companies category folder under the start folder, with index "ROOT"
							// and the subdirectory type given explicitly rather than derived from
							// the name.
							MetaDataFolder companyFolder = CreateCategoryFolder(attrType, rootFolder, "ROOT", MetaDataFolderType.MDFolder_SubDirectories);
						
							itemsProcessed++;

							// Only company attributes at High relevance under "ROOT" get a folder;
							// each element is a MetaDataVirtualFolder describing one company.
							ArrayList sattrs = db.GetSubAttrsByType("ROOT", attrType, AttrIndexRelevance.High);

							TriggerItemGroupScanEvent(sattrs.Count);

							foreach (MetaDataVirtualFolder vf in sattrs)
							{
								// Passing the attribute id ties the folder to the company
								// attribute; the company's index id is reused for all children
								// built below.
								MetaDataFolder companyDir = dataMgr.CreateFolder(vf.AttrId, vf.FolderName, MetaDataFolderType.MDAttr_Company_Directory, vf.IndexId);

								itemsProcessed++;

								TriggerItemScanEvent("Creating Company " + vf.FolderName + "...");

								dataMgr.AttachSubFolderToFolder(companyFolder.FolderId, companyDir.FolderId);

								// Names of the attribute types found under the company's index,
								// such as "Person"; null means no child categories are built.
								string[] companySubAttrTypes = db.GetSubAttrTypes(companyDir.IndexId);

								if (companySubAttrTypes != null)
								{
									foreach (string at in companySubAttrTypes)
									{
										// Equals is ordinal and case-sensitive, so only the exact
										// name "Person" takes the contacts branch.
										if (at.Equals("Person"))
										{
											// The four-argument helper is given a folder type
											// here, so it does no name-based type lookup.
											MetaDataFolder companyContacts = CreateCategoryFolderFromName (at, companyDir, companyDir.IndexId, MetaDataFolderType.MDFolder_SubDirectories);
											
											itemsProcessed++;

											// Direct contacts are people linked to the company at
											// High relevance on both sides. Each gets a folder
											// under the company's contacts folder unless one with
											// that name already exists there.
											ArrayList companyPersonAttr = db.GetSubAttrsByType(companyDir.IndexId, MetaDataAttr.AttrTypes.Person, AttrIndexRelevance.High, AttrIndexRelevance.High);

											// Database querying on the manager is switched off
											// while contact folders are made and switched back on
											// after the related-contacts step.
											dataMgr.QueryDatabaseForData = false;

											// Records the direct contacts' ids so the related pass
											// can skip them; Hashtable.Add throws on a repeated
											// id, which would end the build through the outer
											// catch.
											Hashtable htCompanyAttrIDs = new Hashtable(companyPersonAttr.Count);

											foreach (MetaDataVirtualFolder af in companyPersonAttr)
											{
												// The lookup by name makes a second person with the
												// same display name reuse the first one's folder
												// instead of adding another.
												MetaDataFolder existingCompanyFolder = db.GetSubFolderByName(companyContacts.FolderId, af.FolderName);

												if (existingCompanyFolder == null)
												{
													existingCompanyFolder = dataMgr.CreateFolder(af.FolderName, af.FolderType, af.IndexId);

													dataMgr.AttachSubFolderToFolder(companyContacts.FolderId, existingCompanyFolder.FolderId);
												}
												htCompanyAttrIDs.Add(af.AttrId, null);


											}

											// A second query with broader relevance arguments
											// fetches further linked people; the Related Contacts
											// folder is made only if it returns any.
											ArrayList relatedCompanyPersonAttr = db.GetSubAttrsByType(companyDir.IndexId, MetaDataAttr.AttrTypes.Person, AttrIndexRelevance.Normal, AttrIndexRelevance.AboveNormal, AttrIndexRelevance.Normal, AttrIndexRelevance.High, true);

											if (relatedCompanyPersonAttr.Count > 0)
											{
												// Created with the company's index id and attached
												// next to the direct contacts, inside the company's
												// contacts folder.
												MetaDataFolder relatedContactsFolder = dataMgr.CreateFolder("Related Contacts", MetaDataFolderType.MDFolder_SubDirectories, vf.IndexId);

												TriggerScanMessageEvent("Creating Related Contacts for " + vf.FolderName + "...");

												dataMgr.AttachSubFolderToFolder(companyContacts.FolderId, relatedContactsFolder.FolderId);

												foreach (MetaDataVirtualFolder af in relatedCompanyPersonAttr)
												{	
													// A related person is listed only if they aren't
													// already a direct contact and the Person pass gave
													// them a contact folder, meaning their AttrId is a
													// key in ht. Anyone missing from ht is skipped.
													if (!htCompanyAttrIDs.Contains(af.AttrId) && ht.Contains(af.AttrId))
													{
														MetaDataFolder existingCompanyFolder = db.GetSubFolderByName(relatedContactsFolder.FolderId, af.FolderName);

														if (existingCompanyFolder == null)
														{
															existingCompanyFolder = dataMgr.CreateFolder(af.FolderName, af.FolderType, af.IndexId);

															dataMgr.AttachSubFolderToFolder(relatedContactsFolder.FolderId, existingCompanyFolder.FolderId);
														}
													}
												}
											}
											dataMgr.QueryDatabaseForData = true;
										}
										else if (at.Equals("Company"))
										{
											
										}
										else
										{
											// Every other category, e.g. "Website", gets a plain
											// folder whose type the helper derives from the name.
											MetaDataFolder companyItems = CreateCategoryFolderFromName(at, companyDir, companyDir.IndexId, MetaDataFolderType.None);

											itemsProcessed++;
										}
									}
								}
							}
	
							// One group-finish event per Company pass, raised after all company
							// folders are done.
							if (this.FolderItemGroupScanFinish != null)
							{
								this.FolderItemGroupScanFinish(this, EventArgs.Empty);
							}
	
							break;

						case MetaDataAttr.AttrTypes.Person:
							TriggerItemScanEvent("Creating Contact folders...");
							// Contacts category folder; each contact below gets its own directory
							// folder inside it.
							MetaDataFolder contactFolder = CreateCategoryFolder(attrType, rootFolder, "ROOT", MetaDataFolderType.MDFolder_SubDirectories);
							
							itemsProcessed++;

							// Unlike companies, contacts are taken at Normal relevance under
							// "ROOT".
							ArrayList sattrsperson = db.GetSubAttrsByType("ROOT", attrType, AttrIndexRelevance.Normal);

							TriggerItemGroupScanEvent(sattrsperson.Count);

							foreach (MetaDataVirtualFolder vf in sattrsperson)
							{
								MetaDataFolder personDir = dataMgr.CreateFolder(vf.AttrId, vf.FolderName, MetaDataFolderType.MDAttr_Person_Directory, vf.IndexId);

								itemsProcessed++;

								dataMgr.AttachSubFolderToFolder(contactFolder.FolderId, personDir.FolderId);

								TriggerItemScanEvent("Creating contact " + vf.FolderName + "...");

								// Registers the contact for the later Company pass; a repeated
								// AttrId makes Hashtable.Add throw and ends the build.
								ht.Add(vf.AttrId, new string[] {personDir.FolderId, personDir.IndexId, personDir.FolderName});

								string[] personSubAttrTypes = db.GetSubAttrTypes(personDir.IndexId);

								if (personSubAttrTypes != null)
								{
									foreach (string at in personSubAttrTypes)
									{
										// Every child category of a contact becomes a plain
										// category folder; unlike companies, there is no special
										// branch for any type.
										MetaDataFolder personItems = CreateCategoryFolderFromName(at, personDir, personDir.IndexId, MetaDataFolderType.None);

										itemsProcessed++;
									}
								}
							}
	
	
							if (this.FolderItemGroupScanFinish != null)
							{
								this.FolderItemGroupScanFinish(this, EventArgs.Empty);
							}
							
							break;

						case MetaDataAttr.AttrTypes.News:
							TriggerItemScanEvent("Creating News folder...");

							// News, Website and EmailAddress use the two-argument helper, so their
							// folder type comes from the name, e.g. "MDFolder_News_Attributes", or
							// stays None if no such member exists.
							MetaDataFolder newsFolder = CreateCategoryFolder(attrType, rootFolder);

							// Attributes are fetched by the enum member's name as a string, here
							// "News".
							MetaDataAttr[] metaAttrsNews = this.db.GetAttrsByType(Enum.GetName(typeof(MetaDataAttr.AttrTypes), attrType));

							if (metaAttrsNews != null && metaAttrsNews.GetLength(0) > 0)
							{
								TriggerItemGroupScanEvent(metaAttrsNews.GetLength(0));

								foreach(MetaDataAttr attr in metaAttrsNews)
								{
									// The returned index isn't kept; this pass relies only on what
									// the call itself does for each attribute.
									MetaDataAttrIndex parentIndex = db.GetIndexFromAttrs(attr, true);

									TriggerItemScanEvent("Create news indexes...");
								}
							}

							// Counted once per category, however many attributes were indexed.
							itemsProcessed++;

							if (this.FolderItemGroupScanFinish != null)
							{
								this.FolderItemGroupScanFinish(this, EventArgs.Empty);
							}
							break;

						case MetaDataAttr.AttrTypes.Website:
							TriggerItemScanEvent("Creating Web Sites folder...");

							// Same pattern as News: a name-derived folder type, then one
							// GetIndexFromAttrs call per website attribute.
							MetaDataFolder webFolder = CreateCategoryFolder(attrType, rootFolder);

							MetaDataAttr[] metaAttrsWeb = this.db.GetAttrsByType(Enum.GetName(typeof(MetaDataAttr.AttrTypes), attrType));

							if (metaAttrsWeb != null && metaAttrsWeb.GetLength(0) > 0)
							{
								TriggerItemGroupScanEvent(metaAttrsWeb.GetLength(0));

								foreach(MetaDataAttr attr in metaAttrsWeb)
								{
									MetaDataAttrIndex parentIndex = db.GetIndexFromAttrs(attr, true);

									TriggerItemScanEvent("Create website indexes...");
								}
							}

							itemsProcessed++;

							if (this.FolderItemGroupScanFinish != null)
							{
								this.FolderItemGroupScanFinish(this, EventArgs.Empty);
							}
							break;

						case MetaDataAttr.AttrTypes.Grouping:
							TriggerItemScanEvent("Creating Groupings folder...");
							
							// Groupings and Projects get only an empty category folder here; their
							// children come later from AddGroup, for instance through AutoGroups.
							MetaDataFolder groupingFolder = CreateCategoryFolder(attrType, rootFolder, "ROOT", MetaDataFolderType.MDFolder_SubDirectories);

							itemsProcessed++;
							
							if (this.FolderItemGroupScanFinish != null)
							{
								this.FolderItemGroupScanFinish(this, EventArgs.Empty);
							}

							break;
						case MetaDataAttr.AttrTypes.Project:
							TriggerItemScanEvent("Creating Projects folder...");
							
							MetaDataFolder projectFolder = CreateCategoryFolder(attrType, rootFolder, "ROOT", MetaDataFolderType.MDFolder_SubDirectories);

							itemsProcessed++;

							if (this.FolderItemGroupScanFinish != null)
							{
								this.FolderItemGroupScanFinish(this, EventArgs.Empty);
							}

							break;

						case MetaDataAttr.AttrTypes.Directory:
							
							TriggerItemScanEvent("Creating Directory folder...");
							
							// This folder receives the drive, directory and special root records
							// moved below.
							MetaDataFolder attrFolder = CreateCategoryFolder(attrType, rootFolder, "ROOT", MetaDataFolderType.MDFolder_SubDirectories);
							
							// Previously created root records are moved under the Directory folder
							// or the start folder; the start folder itself stays a root.
							// UpdateFolderRoot(…, false) clears their root flag so they are no
							// longer listed as roots.
							ArrayList rootRecords = db.GetRootFolders();

							if (rootRecords != null)
							{
								foreach (MetaDataFolder mdf in rootRecords)
								{
									// Drive and directory roots are moved under the Directory
									// folder.
									if ((mdf.FolderType == MetaDataFolderType.OS_Drive) || (mdf.FolderType == MetaDataFolderType.OS_Directory))
									{
										db.UpdateFolderRoot(mdf.FolderId, false);
										dataMgr.AttachSubFolderToFolder(attrFolder.FolderId, mdf.FolderId);
									}

									else if (mdf.FolderType == MetaDataFolderType.Outlook_Today)
									{
										db.UpdateFolderRoot(mdf.FolderId, false);
										dataMgr.AttachSubFolderToFolder(attrFolder.FolderId, mdf.FolderId);
									}

									else if (mdf.FolderType < MetaDataFolderType.MDAttr_Person_Directory && mdf.FolderId != rootFolder.FolderId)
									{
										// Reached for folder types declared before
										// MDAttr_Person_Directory in the enum. The start folder is
										// excluded by id so it isn't made its own child; the
										// others move under the start folder.
										db.UpdateFolderRoot(mdf.FolderId, false);
										dataMgr.AttachSubFolderToFolder(rootFolder.FolderId, mdf.FolderId);
									}
								}
							}

							itemsProcessed++;

							if (this.FolderItemGroupScanFinish != null)
							{
								this.FolderItemGroupScanFinish(this, EventArgs.Empty);
							}
							
							break;

						case MetaDataAttr.AttrTypes.EmailAddress:

							TriggerItemScanEvent("Creating Email folder...");

							MetaDataFolder emailFolder = CreateCategoryFolder(attrType, rootFolder);

							MetaDataAttr[] metaAttrs = this.db.GetAttrsByType(Enum.GetName(typeof(MetaDataAttr.AttrTypes), attrType));

							if (metaAttrs != null && metaAttrs.GetLength(0) > 0)
							{
								TriggerItemGroupScanEvent(metaAttrs.GetLength(0));

								foreach(MetaDataAttr attr in metaAttrs)
								{
									MetaDataAttrIndex parentIndex = db.GetIndexFromAttrs(attr, true);

									TriggerItemScanEvent("Create email indexes...");
								}
							}

							itemsProcessed++;

							if (this.FolderItemGroupScanFinish != null)
							{
								this.FolderItemGroupScanFinish(this, EventArgs.Empty);
							}
							break;

						case MetaDataAttr.AttrTypes.Application:
							TriggerItemScanEvent("Creating Applications folder...");
							
							MetaDataFolder appFolder = CreateCategoryFolder(attrType, rootFolder, "ROOT", MetaDataFolderType.MDFolder_SubDirectories);
							
							// Names of the file groups enabled in preferences; null or empty means
							// no application sub-folders are created.
							string[] activeGroups = prefs.GetPrefArray("FILE INCLUDE GROUPS");

							if(activeGroups != null && activeGroups.GetLength(0) > 0)
							{
								foreach (string groupItem in activeGroups)
								{
									// ToLower makes matching case-insensitive.
									// "picture"/"pictures" and "document"/"documents" share one
									// folder each, and names not listed fall to default and are
									// ignored.
									string gi = groupItem.ToLower();
									switch (gi)
									{
										case "audio":
											// A folder is made only if none with this display name
											// is already under the Applications folder, so
											// repeated builds don't add copies.
											MetaDataFolder audioFolder = db.GetSubFolderByName(appFolder.FolderId, "Audio Files");
											if (audioFolder == null)
											{
												// The new folder gets a fresh GUID id and uses the
												// group name as written in preferences, original
												// case, as its index id.
												audioFolder = new MetaDataFolder(Guid.NewGuid().ToString(), "Audio Files", MetaDataFolderType.MDFolder_Application_Attributes, groupItem);
												// Written straight to the database rather than
												// through the manager: the folder record is deleted
												// then inserted, then the same is done for a new
												// hierarchy record linking it under the Applications
												// folder.
												this.db.DeleteObject(audioFolder);
												this.db.InsertObject(audioFolder);

												MetaDataFolderHierarchy aFolderHierarchy = new MetaDataFolderHierarchy(Guid.NewGuid().ToString(), appFolder.FolderId, audioFolder.FolderId);
												this.db.DeleteObject(aFolderHierarchy);
												this.db.InsertObject(aFolderHierarchy);
											}
											break;

										case "picture":
										case "pictures":
											MetaDataFolder pictureFolder = db.GetSubFolderByName(appFolder.FolderId, "Image Files");
											if (pictureFolder == null)
											{
												pictureFolder = new MetaDataFolder(Guid.NewGuid().ToString(), "Image Files", MetaDataFolderType.MDFolder_Application_Attributes, groupItem);
												this.db.DeleteObject(pictureFolder);
												this.db.InsertObject(pictureFolder);

												MetaDataFolderHierarchy picFolderHierarchy = new MetaDataFolderHierarchy(Guid.NewGuid().ToString(), appFolder.FolderId, pictureFolder.FolderId);
												this.db.DeleteObject(picFolderHierarchy);
												this.db.InsertObject(picFolderHierarchy);
											}
											break;

										case "multimedia":
											MetaDataFolder multimediaFolder = db.GetSubFolderByName(appFolder.FolderId, "Multimedia Files");
											if (multimediaFolder == null)
											{
												multimediaFolder = new MetaDataFolder(Guid.NewGuid().ToString(), "Multimedia Files", MetaDataFolderType.MDFolder_Application_Attributes, groupItem);
												this.db.DeleteObject(multimediaFolder);
												this.db.InsertObject(multimediaFolder);

												MetaDataFolderHierarchy multimediaFolderHierarchy = new MetaDataFolderHierarchy(Guid.NewGuid().ToString(), appFolder.FolderId, multimediaFolder.FolderId);
												this.db.DeleteObject(multimediaFolderHierarchy);
												this.db.InsertObject(multimediaFolderHierarchy);
											}
											break;
										case "document":
										case "documents":
											MetaDataFolder docFolder = db.GetSubFolderByName(appFolder.FolderId, "Document Files");
											if (docFolder == null)
											{
												docFolder = new MetaDataFolder(Guid.NewGuid().ToString(), "Document Files", MetaDataFolderType.MDFolder_Application_Attributes, groupItem);
												this.db.DeleteObject(docFolder);
												this.db.InsertObject(docFolder);

												MetaDataFolderHierarchy docFolderHierarchy = new MetaDataFolderHierarchy(Guid.NewGuid().ToString(), appFolder.FolderId, docFolder.FolderId);
												this.db.DeleteObject(docFolderHierarchy);
												this.db.InsertObject(docFolderHierarchy);
											}
											break;

										case "zip":
											MetaDataFolder zipFolder = db.GetSubFolderByName(appFolder.FolderId, "Zip Files");
											if (zipFolder == null)
											{
												zipFolder = new MetaDataFolder(Guid.NewGuid().ToString(), "Zip Files", MetaDataFolderType.MDFolder_Application_Attributes, groupItem);
												this.db.DeleteObject(zipFolder);
												this.db.InsertObject(zipFolder);

												MetaDataFolderHierarchy zipFolderHierarchy = new MetaDataFolderHierarchy(Guid.NewGuid().ToString(), appFolder.FolderId, zipFolder.FolderId);
												this.db.DeleteObject(zipFolderHierarchy);
												this.db.InsertObject(zipFolderHierarchy);
											}
											break;

										case "internet":
											MetaDataFolder internetFolder = db.GetSubFolderByName(appFolder.FolderId, "Internet Files");
											if (internetFolder == null)
											{
												internetFolder = new MetaDataFolder(Guid.NewGuid().ToString(), "Internet Files", MetaDataFolderType.MDFolder_Application_Attributes, groupItem);
												this.db.DeleteObject(internetFolder);
												this.db.InsertObject(internetFolder);

												MetaDataFolderHierarchy internetFolderHierarchy = new MetaDataFolderHierarchy(Guid.NewGuid().ToString(), appFolder.FolderId, internetFolder.FolderId);
												this.db.DeleteObject(internetFolderHierarchy);
												this.db.InsertObject(internetFolderHierarchy);
											}
											break;

										case "programming":
											MetaDataFolder programmingFolder = db.GetSubFolderByName(appFolder.FolderId, "Programming Files");
											if (programmingFolder == null)
											{
												programmingFolder = new MetaDataFolder(Guid.NewGuid().ToString(), "Programming Files", MetaDataFolderType.MDFolder_Application_Attributes, groupItem);
												this.db.DeleteObject(programmingFolder);
												this.db.InsertObject(programmingFolder);

												MetaDataFolderHierarchy programmingFolderHierarchy = new MetaDataFolderHierarchy(Guid.NewGuid().ToString(), appFolder.FolderId, programmingFolder.FolderId);
												this.db.DeleteObject(programmingFolderHierarchy);
												this.db.InsertObject(programmingFolderHierarchy);
											}
											break;

										case "office":
											MetaDataFolder officeFolder = db.GetSubFolderByName(appFolder.FolderId, "Microsoft Office Files");
											if (officeFolder == null)
											{
												officeFolder = new MetaDataFolder(Guid.NewGuid().ToString(), "Microsoft Office Files", MetaDataFolderType.MDFolder_Application_Attributes, groupItem);
												this.db.DeleteObject(officeFolder);
												this.db.InsertObject(officeFolder);

												MetaDataFolderHierarchy officeFolderHierarchy = new MetaDataFolderHierarchy(Guid.NewGuid().ToString(), appFolder.FolderId, officeFolder.FolderId);
												this.db.DeleteObject(officeFolderHierarchy);
												this.db.InsertObject(officeFolderHierarchy);
											}
											break;

										case "act":
											MetaDataFolder actFolder = db.GetSubFolderByName(appFolder.FolderId, "Act Items");
											if (actFolder == null)
											{
												actFolder = new MetaDataFolder(Guid.NewGuid().ToString(), "Act Items", MetaDataFolderType.MDFolder_Application_Attributes, groupItem);
												this.db.DeleteObject(actFolder);
												this.db.InsertObject(actFolder);

												MetaDataFolderHierarchy actFolderHierarchy = new MetaDataFolderHierarchy(Guid.NewGuid().ToString(), appFolder.FolderId, actFolder.FolderId);
												this.db.DeleteObject(actFolderHierarchy);
												this.db.InsertObject(actFolderHierarchy);
											}
											break;

										case "outlook":
											MetaDataFolder outlookFolder = db.GetSubFolderByName(appFolder.FolderId, "Outlook Items");
											if (outlookFolder == null)
											{
												outlookFolder = new MetaDataFolder(Guid.NewGuid().ToString(), "Outlook Items", MetaDataFolderType.MDFolder_Application_Attributes, groupItem);
												this.db.DeleteObject(outlookFolder);
												this.db.InsertObject(outlookFolder);

												MetaDataFolderHierarchy outlookFolderHierarchy = new MetaDataFolderHierarchy(Guid.NewGuid().ToString(), appFolder.FolderId, outlookFolder.FolderId);
												this.db.DeleteObject(outlookFolderHierarchy);
												this.db.InsertObject(outlookFolderHierarchy);
											}
											break;

										case "all":
											MetaDataFolder allFilesFolder = db.GetSubFolderByName(appFolder.FolderId, "All Files");
											if (allFilesFolder == null)
											{
												allFilesFolder = new MetaDataFolder(Guid.NewGuid().ToString(), "All Files", MetaDataFolderType.MDFolder_Application_Attributes, groupItem);
												this.db.DeleteObject(allFilesFolder);
												this.db.InsertObject(allFilesFolder);

												MetaDataFolderHierarchy allFilesFolderHierarchy = new MetaDataFolderHierarchy(Guid.NewGuid().ToString(), appFolder.FolderId, allFilesFolder.FolderId);
												this.db.DeleteObject(allFilesFolderHierarchy);
												this.db.InsertObject(allFilesFolderHierarchy);
											}
											break;

										case "contentscanning":
											MetaDataFolder scanningFolder = db.GetSubFolderByName(appFolder.FolderId, "Content Scanning Files");
											if (scanningFolder == null)
											{
												scanningFolder = new MetaDataFolder(Guid.NewGuid().ToString(), "Content Scanning Files", MetaDataFolderType.MDFolder_Application_Attributes, groupItem);
												this.db.DeleteObject(scanningFolder);
												this.db.InsertObject(scanningFolder);

												MetaDataFolderHierarchy scanningFolderHierarchy = new MetaDataFolderHierarchy(Guid.NewGuid().ToString(), appFolder.FolderId, scanningFolder.FolderId);
												this.db.DeleteObject(scanningFolderHierarchy);
												this.db.InsertObject(scanningFolderHierarchy);
											
											}
											break;
										default:
											break;
									}
								}
							}

							itemsProcessed++;

							if (this.FolderItemGroupScanFinish != null)
							{
								this.FolderItemGroupScanFinish(this, EventArgs.Empty);
							}

							break;

						// Indexes each Year attribute the same way as the News pass but creates no
						// folder and counts nothing.
						case MetaDataAttr.AttrTypes.Year:

							MetaDataAttr[] metaAttrsYear = db.GetAttrsByType(Enum.GetName(typeof(MetaDataAttr.AttrTypes), attrType));

							if (metaAttrsYear != null && metaAttrsYear.GetLength(0) > 0)
							{
								TriggerItemGroupScanEvent(metaAttrsYear.GetLength(0));

								foreach (MetaDataAttr attr in metaAttrsYear)
								{
									MetaDataAttrIndex parentIndex = db.GetIndexFromAttrs(attr, true);

									TriggerItemScanEvent("Create year indexes...");
								}
							}

							if (this.FolderItemGroupScanFinish != null)
							{
								this.FolderItemGroupScanFinish(this, EventArgs.Empty);
							}

							break;
						
						default:
							break;
					}
				}

				// Create Root Workspace folder

				MetaDataAttr workspaceRootAttr = dataMgr.CreateAttr("Jalrolio Workspace", MetaDataAttr.AttrTypes.Directory, AttrIndexRelevance.Low);

				// The workspace index is built from a one-entry table holding the new Directory
				// attribute, keyed by its name in upper case.
				Hashtable dirAttrs = new Hashtable();

				dirAttrs.Add(workspaceRootAttr.AttrName.ToUpper(), workspaceRootAttr);

				MetaDataAttrIndex dirAttrIndex = dataMgr.CreateIndex(dirAttrs);

				// The workspace folder takes that new index's id, binding it to the index that
				// receives the moved items below.
				MetaDataFolder workspaceFolder = dataMgr.CreateFolder("Workspace", MetaDataFolderType.MDSpecial_Workspace, dirAttrIndex.AttrIndexId);

				itemsProcessed++;

				dataMgr.AttachSubFolderToFolder(rootFolder.FolderId, workspaceFolder.FolderId);

				// Path of the current user's Favorites folder; the prefix below turns it into a
				// path looked up beneath the start folder.
				string defaultScanDir = System.Environment.GetFolderPath(System.Environment.SpecialFolder.Favorites);

				// For example, with Favorites at path P the lookup path becomes "Scanned Content\"
				// followed by P.
				defaultScanDir = "Scanned Content\\" + defaultScanDir;

				// Moving scanned content into the workspace is optional: any exception in this
				// block is discarded and the build goes on to the calendar.
				try
				{
					MetaDataFolder scanDir = db.GetFolderByPath(rootFolder.FolderId, defaultScanDir);

					if (scanDir != null)
					{
						ArrayList subFolders = db.GetSubFolders(scanDir.FolderId);

						if (subFolders != null)
						{
							foreach (MetaDataFolder mmd in subFolders)
							{
								// This overload takes folder objects rather than ids; each
								// sub-folder of the scanned directory is attached under the
								// workspace.
								dataMgr.AttachSubFolderToFolder(workspaceFolder, mmd);
							}
						}

						ArrayList subItems = db.GetIndexItems(scanDir.IndexId);

						if (subItems != null)
						{
							foreach (MetaDataItem mmi in subItems)
							{
								// Items of the scanned directory's index are attached to the
								// workspace index.
								dataMgr.AttachItemToIndex(dirAttrIndex, mmi);
							}
						}
					}

				}
				catch{}

				TriggerItemScanEvent("Creating Calendar folder...");

				// Calendar holds six relative-date folders, each with its own fixed index id such
				// as "TODAY" or "LASTMONTH".
				MetaDataFolder calendarFolder = dataMgr.CreateFolder("Calendar", MetaDataFolderType.MDSpecial_Calendar, "CALENDAR");
				
				itemsProcessed++;

				dataMgr.AttachSubFolderToFolder(rootFolder.FolderId, calendarFolder.FolderId);

				MetaDataFolder todayFolder = dataMgr.CreateFolder("Today", MetaDataFolderType.MDDate_Today, "TODAY");
				
				dataMgr.AttachSubFolderToFolder(calendarFolder.FolderId, todayFolder.FolderId);
				
				MetaDataFolder yesterdayFolder = dataMgr.CreateFolder("Yesterday", MetaDataFolderType.MDDate_Yesterday, "YESTERDAY");
				
				dataMgr.AttachSubFolderToFolder(calendarFolder.FolderId, yesterdayFolder.FolderId);
				
				MetaDataFolder thisWeekFolder = dataMgr.CreateFolder("This Week", MetaDataFolderType.MDDate_ThisWeek, "THISWEEK");
				
				dataMgr.AttachSubFolderToFolder(calendarFolder.FolderId, thisWeekFolder.FolderId);

				MetaDataFolder lastWeekFolder = dataMgr.CreateFolder("Last Week", MetaDataFolderType.MDDate_LastWeek, "LASTWEEK");
				
				dataMgr.AttachSubFolderToFolder(calendarFolder.FolderId, lastWeekFolder.FolderId);

				MetaDataFolder thisMonthFolder = dataMgr.CreateFolder("This Month", MetaDataFolderType.MDDate_ThisMonth, "THISMONTH");
				
				dataMgr.AttachSubFolderToFolder(calendarFolder.FolderId, thisMonthFolder.FolderId);

				MetaDataFolder lastMonthFolder = dataMgr.CreateFolder("Last Month", MetaDataFolderType.MDDate_LastMonth, "LASTMONTH");
				
				dataMgr.AttachSubFolderToFolder(calendarFolder.FolderId, lastMonthFolder.FolderId);
				
				// Group-finish is raised here and again after the AutoGroups step, whether or not
				// any groups were built.
				if (this.FolderItemGroupScanFinish != null)
				{
					this.FolderItemGroupScanFinish(this, EventArgs.Empty);
				}

				// Preset groups come last because AddGroup attaches under the Projects, Groupings,
				// Contacts and Companies root folders by name, and those exist only after the
				// passes above.
				if (buildGroups)
				{
					AutoGroups(this.groups);
				}
			
				if (this.FolderItemGroupScanFinish != null)
				{
					this.FolderItemGroupScanFinish(this, EventArgs.Empty);
				}


				TriggerItemScanEvent("Finished meta data folder creation.");

				if (this.FolderFinishedScan != null)
				{
					// Reports the running tally in itemsProcessed, not the planned count sent at
					// the start.
					FolderFinishedScanArgs ffsarg = new FolderFinishedScanArgs(itemsProcessed);
					this.FolderFinishedScan(this, ffsarg);
				}

			}
			catch (Exception exc)
			{
				// Not rethrown: HandleThreadError publishes the error and raises ThreadError, and
				// the method then returns normally.
				HandleThreadError("Error creating meta data folders", exc);
			}
		}
		
		/// <summary>
		/// Same as the three-argument form, using the database given to the constructor.
		/// </summary>
		public MetaDataAttr.AttrTypes CheckGroup (string grptype, string groupname)
		{
			return CheckGroup(db, grptype, groupname);
		}

		/// <summary>
		/// Returns the stored attribute type for a name, or None if the lookup fails. For grptype
		/// "Contact" the name is first rewritten with NormalizeName: last name L and first name F
		/// give "L, F", last name alone gives "L", first name alone gives "F", and with neither the
		/// name is left unchanged. A name with no stored attribute leaves attr null, so reading
		/// AttrType throws, and the catch publishes that and returns None.
		/// </summary>
		public MetaDataAttr.AttrTypes CheckGroup(MetaDatabase dbx, string grptype, string groupname)
		{
			try
			{
				// Only the exact, case-sensitive "Contact" triggers name normalization; other
				// group types look the name up as given.
				if (grptype.Equals("Contact"))
				{
					MetaUtilityLibrary.NormalName ln = MetaUtilityLibrary.NormalizeName(groupname, true);
					
					if (ln.LastName != null && ln.LastName.Trim().Length > 0)
					{
						groupname = ln.LastName;
						
						if (ln.FirstName != null && ln.FirstName.Trim().Length > 0)
						{
							groupname = groupname + ", " + ln.FirstName;
						}
					}
					// try to build alternate form of name
					else if (ln.FirstName != null && ln.FirstName.Trim().Length > 0)
					{
						groupname = ln.FirstName;
					}
				}
			
				MetaDataAttr attr = dbx.GetAttrByName(groupname);
				
				return attr.AttrType;

			}

			catch (Exception ex)
			{
				ExceptionManager.Publish(new ApplicationException("Error creating Group/Project", ex));
				return MetaDataAttr.AttrTypes.None;
			}
		}

		/// <summary>
		/// Uses the constructor's database and passes the resulting attribute back through
		/// returnattr.
		/// </summary>
		public int AddGroup (MetaDataAttr.AttrTypes grptype, string groupname, ref MetaDataAttr returnattr)
		{
			return AddGroup(db, grptype, groupname, ref returnattr);
		}

		/// <summary>
		/// Discards the resulting attribute; the return code is the same as from the full overload.
		/// </summary>
		public int AddGroup (MetaDataAttr.AttrTypes grptype, string groupname)
		{
			MetaDataAttr returnattr = null;

			return AddGroup(db, grptype, groupname, ref returnattr);
		}

		/// <summary>
		/// Creates or reuses the attribute named groupname and gives it a directory folder under
		/// the root folder for its type: Projects, Contacts, Companies or Groupings. If the name
		/// already exists with a different type, the call is handed to UpdateGroup and its result
		/// returned. On success resultattr is set and 2 returned; any exception inside the try is
		/// published and gives -1. A type outside those four leaves groupingFolder null, as does a
		/// missing root folder, and dereferencing it throws, so the method returns -1.
		/// </summary>
		public int AddGroup (MetaDatabase dbx, MetaDataAttr.AttrTypes grptype, string groupname, ref MetaDataAttr resultattr)
		{
			MetaDataFolder groupingFolder = null;
			
			MetaDataAttr mdattr = dbx.GetAttrByName(groupname);

			bool isNew = false;

			// The lookup and this hand-off happen before the try, so UpdateGroup's own result,
			// including its -1 on error, is returned unchanged.
			if (mdattr != null && mdattr.AttrType != grptype)
			{
				// The meta data type for this attribute doesnt match the attr type passed
				// in to this method so we try to change the type
				return  UpdateGroup (dbx, mdattr, grptype, ref resultattr);
			}

			try
			{
				switch(grptype)
				{
					case MetaDataAttr.AttrTypes.Project:
						groupingFolder = dbx.GetRootMetaDataFolderByName("Projects");
						if (mdattr == null)
						{
							mdattr = new MetaDataAttr(Guid.NewGuid().ToString(), groupname, MetaDataAttr.AttrTypes.Project);
							isNew = true;
						}
						break;

					case MetaDataAttr.AttrTypes.Person:
						groupingFolder = dbx.GetRootMetaDataFolderByName("Contacts");
						if (mdattr == null)
						{
							mdattr = new MetaDataAttr(Guid.NewGuid().ToString(), groupname, MetaDataAttr.AttrTypes.Person);
							isNew = true;
						}
						break;
					
					case MetaDataAttr.AttrTypes.Company:
						groupingFolder = dbx.GetRootMetaDataFolderByName("Companies");
						if (mdattr == null)
						{
							mdattr = new MetaDataAttr(Guid.NewGuid().ToString(), groupname, MetaDataAttr.AttrTypes.Company);
							isNew = true;
						}
						break;
					
					case MetaDataAttr.AttrTypes.Grouping:
						groupingFolder = dbx.GetRootMetaDataFolderByName("Groupings");
						if (mdattr == null)
						{
							mdattr = new MetaDataAttr(Guid.NewGuid().ToString(), groupname, MetaDataAttr.AttrTypes.Grouping);
							isNew = true;
						}
						break;
				}

				// Only a newly built attribute is inserted. An existing one of the same type is
				// reused, but a new directory folder is still created and attached on every call.
				if (isNew)
				{
					dbx.InsertObject(mdattr);
				}

				// Index for the attribute; its id becomes the new folder's index id.
				MetaDataAttrIndex mdIndex = dbx.GetIndexFromAttrs(mdattr, true);

				// The folder type is looked up by name and ignores case: if AttrTypeString is
				// "Project", the member sought is "MDAttr_Project_Directory". A missing member
				// throws and the method returns -1.
				MetaDataFolderType mdt = (MetaDataFolderType)Enum.Parse(typeof(MetaDataFolderType), "MDAttr_" + mdattr.AttrTypeString + "_Directory", true);

				MetaDataFolder mdf = dataMgr.CreateFolder(mdattr.AttrId, groupname, mdt, mdIndex.AttrIndexId);

				dataMgr.AttachSubFolderToFolder(groupingFolder.FolderId, mdf.FolderId);

				resultattr = mdattr;

				return 2;
			}
			catch (Exception ex)
			{
				ExceptionManager.Publish(new ApplicationException("Error creating Group/Project", ex));
				return -1;
			}
		}

		/// <summary>
		/// Retypes an existing attribute and rebuilds its directory folder under the root folder
		/// for the new type. Only four changes are accepted: Grouping to Project, Project to
		/// Grouping, Person to Company, and Directory to any type; anything else returns 0 with
		/// nothing changed. On success the old folder of that name under the old type's root is
		/// deleted and a new folder is created, then filled with category sub-folders for Company
		/// or Person. returnattr is then set and 1 returned, and exceptions are published and give
		/// -1.
		/// </summary>
		public int UpdateGroup (MetaDatabase dbx, MetaDataAttr mdattr, MetaDataAttr.AttrTypes newtype, ref MetaDataAttr returnattr)
		{
			try
			{
				MetaDataFolder groupingFolderNew = null;
				string rootFolderName = null;
				MetaDataAttr.AttrTypes newAttrType = MetaDataAttr.AttrTypes.None;
				MetaDataAttr.AttrTypes oldAttrType = mdattr.AttrType;

				// && binds tighter than ||, so this reads as four alternatives; the Directory
				// alternative accepts any newtype.
				if (oldAttrType == MetaDataAttr.AttrTypes.Grouping && newtype == MetaDataAttr.AttrTypes.Project ||
					oldAttrType == MetaDataAttr.AttrTypes.Project && newtype == MetaDataAttr.AttrTypes.Grouping ||
					oldAttrType == MetaDataAttr.AttrTypes.Person  && newtype == MetaDataAttr.AttrTypes.Company||
					oldAttrType == MetaDataAttr.AttrTypes.Directory)
				{
					newAttrType = newtype;

					// Picks the root folder name for the new type; for a type outside these four,
					// rootFolderName stays null.
					switch(newtype)
					{
						case MetaDataAttr.AttrTypes.Project:
							rootFolderName = "Projects";
							break;

						case MetaDataAttr.AttrTypes.Grouping:
							rootFolderName = "Groupings";
							break;

						case MetaDataAttr.AttrTypes.Company:
							rootFolderName = "Companies";
							break;
						
						case MetaDataAttr.AttrTypes.Person:
							rootFolderName = "Contacts";
							break;
					}
				
					if (mdattr.AttrType == newAttrType)
					{
						groupingFolderNew = dbx.GetRootMetaDataFolderByName(rootFolderName);
					}

					else if (mdattr.AttrType > MetaDataAttr.AttrTypes.None)
					{
						groupingFolderNew = dbx.GetRootMetaDataFolderByName(rootFolderName);
						mdattr.AttrType = newAttrType;
					}

					else
					{
						groupingFolderNew = dbx.GetRootMetaDataFolderByName(rootFolderName);
						mdattr.AttrType = newAttrType;
					}

					// Whichever branch above ran, the attribute ends with newtype and is saved
					// before its index is fetched.
					mdattr.AttrType = newtype;
					
					dbx.UpdateObject(mdattr);

					// Index fetched by attribute id; its id is used for the replacement folder.
					MetaDataAttrIndex mdIndexNew = dbx.GetIndexFromAttrs(mdattr.AttrId, true);

					MetaDataFolder oldFolder = null;
					MetaDataFolder rootFolderTest = null;

					// The old type picks which root folder to search for the old directory folder.
					// A Directory original matches no case, so nothing is deleted for it.
					switch(oldAttrType)
					{
						case MetaDataAttr.AttrTypes.Person:
							rootFolderTest = dbx.GetRootMetaDataFolderByName("Contacts");
							break;

						case MetaDataAttr.AttrTypes.Company:
							rootFolderTest = dbx.GetRootMetaDataFolderByName("Companies");
							break;
						
						case MetaDataAttr.AttrTypes.Grouping:
							rootFolderTest = dbx.GetRootMetaDataFolderByName("Groupings");
							break;

						case MetaDataAttr.AttrTypes.Project:
							rootFolderTest = dbx.GetRootMetaDataFolderByName("Projects");
							break;
					}

					if (rootFolderTest != null)
					{
						oldFolder = dbx.GetSubFolderByName(rootFolderTest.FolderId, mdattr.AttrName);

						if (oldFolder != null)
						{

							// The old folder is found by the attribute's name and deleted before
							// the replacement is created.
							dbx.DeleteFolder(oldFolder.FolderId, true);	
						
						}
					}

					// Same name-based lookup as in AddGroup, now with the new type, e.g.
					// "MDAttr_Company_Directory" after a change to Company.
					MetaDataFolderType mdtNew = (MetaDataFolderType)Enum.Parse(typeof(MetaDataFolderType), "MDAttr_" + mdattr.AttrTypeString + "_Directory", true);
				
					MetaDataFolder mdfnew = dataMgr.CreateFolder(mdattr.AttrId, mdattr.AttrName, mdtNew, mdIndexNew.AttrIndexId);
				
					dataMgr.AttachSubFolderToFolder(groupingFolderNew.FolderId, mdfnew.FolderId);

					if (mdattr.AttrType == MetaDataAttr.AttrTypes.Company)
					{
						string[] attrCategories = dbx.GetSubAttrTypes(mdfnew.IndexId);
						
						if (attrCategories != null)
						{
							foreach (string itemType in attrCategories)
							{
								if(itemType.Equals("Person"))
								{
									// Unlike the build pass, this path creates no new contact
									// folders; it only links people who already have a folder of
									// their name under the Contacts root.
									MetaDataFolder personFolder = dbx.GetRootMetaDataFolderByName("Contacts");

									// The five-argument helper is called with
									// MDAttr_Person_Directory as the folder type.
									MetaDataFolder attrFolder = CreateCategoryFolderFromName (itemType, mdfnew, mdfnew.IndexId, MetaDataFolderType.MDAttr_Person_Directory, dataMgr);
								
									ArrayList companyPersonAttr = dbx.GetSubAttrsByType(mdfnew.IndexId, MetaDataAttr.AttrTypes.Person, AttrIndexRelevance.High, AttrIndexRelevance.High);
									
									// Records only direct contacts that were actually attached; a
									// repeated id makes Hashtable.Add throw, giving -1.
									Hashtable htCompanyAttrIDs = new Hashtable(companyPersonAttr.Count);
									
									foreach (MetaDataVirtualFolder vf in companyPersonAttr)
									{
										MetaDataFolder existingPersonFolder = dbx.GetSubFolderByName(personFolder.FolderId, vf.FolderName);

										if (existingPersonFolder != null)
										{
											dataMgr.AttachSubFolderToFolder(attrFolder.FolderId, existingPersonFolder.FolderId);
											htCompanyAttrIDs.Add(vf.AttrId, null);
										}
									}

									ArrayList relatedCompanyPersonAttr = dbx.GetSubAttrsByType(mdfnew.IndexId, MetaDataAttr.AttrTypes.Person, AttrIndexRelevance.Normal, AttrIndexRelevance.AboveNormal, AttrIndexRelevance.Normal, AttrIndexRelevance.High, true);

									if (relatedCompanyPersonAttr.Count > 0)
									{
										// Created whenever the broader query returns anyone, even
										// if none of them turns out to have an existing folder to
										// attach.
										MetaDataFolder relatedContactsFolder = dataMgr.CreateFolder("Related Contacts", MetaDataFolderType.MDAttr_Person_Directory, mdfnew.IndexId);

										dataMgr.AttachSubFolderToFolder(attrFolder.FolderId, relatedContactsFolder.FolderId);
										
										foreach (MetaDataVirtualFolder vf in relatedCompanyPersonAttr)
										{	
											if (!htCompanyAttrIDs.Contains(vf.AttrId))
											{
												MetaDataFolder existingPersonFolder = dbx.GetSubFolderByName(personFolder.FolderId, vf.FolderName);

												if (existingPersonFolder != null)
												{		
													dataMgr.AttachSubFolderToFolder(relatedContactsFolder.FolderId, existingPersonFolder.FolderId);
												}
											}
										}
									}
								
								}
								else if (itemType.Equals("Company"))
								{
									
								}
								else
								{
									// Other categories get a plain folder whose type the
									// five-argument helper derives with the "MDAttr_" prefix.
									MetaDataFolder attrFolder = CreateCategoryFolderFromName (itemType, mdfnew, mdfnew.IndexId, MetaDataFolderType.None, dataMgr);
								}
							}
						}
					}
					else if (mdattr.AttrType == MetaDataAttr.AttrTypes.Person)
					{
						// Contacts get one category folder for every child type, with no special
						// case for Person.
						string[] attrCategories = dbx.GetSubAttrTypes(mdfnew.IndexId);
						
						if (attrCategories != null)
						{
							foreach (string itemType in attrCategories)
							{
								MetaDataFolder attrFolder = CreateCategoryFolderFromName (itemType, mdfnew, mdfnew.IndexId, MetaDataFolderType.None, dataMgr);
							}
						}
					}

					returnattr = mdattr;
				
					return 1;
				}

				return 0;
			}
			catch (Exception ex)
			{
				ExceptionManager.Publish(new ApplicationException("Error updating Group/Project", ex));
				return -1;
			}
		}

		/// <summary>
		/// Wraps a single set name in an array. Null or empty returns -1 without calling the array
		/// form, and exceptions are published and rethrown.
		/// </summary>
		public int AutoGroups (string grouptype)
		{
			try
			{
				if (grouptype == null || grouptype.Length == 0)
				{
					return -1;
				}

				string[] grouparray = new string[1];

				grouparray[0] = grouptype;

				return AutoGroups(grouparray);
			}
			catch (Exception ex)
			{
				ExceptionManager.Publish(new ApplicationException("Error in autogroup", ex));
				throw ex;
			}
		}

		/// <summary>
		/// Adds a preset list of Grouping and Project folders for each named business area. Names
		/// match exactly and case-sensitively, so "HR" works but "hr" is skipped, and unknown names
		/// are ignored. Returns -1 for a null or empty array and 1 otherwise. AddGroup results are
		/// not checked, and AddGroup reports most failures through its return value, so one failed
		/// group doesn't stop the rest.
		/// </summary>
		public int AutoGroups (string[] grouptypes)
		{
			try
			{
				if (grouptypes == null || grouptypes.GetLength(0) == 0)
				{
					return -1;
				}

				foreach (string groupItem in grouptypes)
				{
					switch (groupItem)
				{
						case "Personal":
						
							// Each call makes a folder under the matching root. A name already
							// stored as the other of these two types is retyped by UpdateGroup
							// instead of being added again.
							AddGroup(MetaDataAttr.AttrTypes.Grouping, "Friends");
							AddGroup(MetaDataAttr.AttrTypes.Grouping, "Family");
							AddGroup(MetaDataAttr.AttrTypes.Grouping, "Business Contacts");
							AddGroup(MetaDataAttr.AttrTypes.Grouping, "College Friends");
							AddGroup(MetaDataAttr.AttrTypes.Grouping, "Miscellaneous");

							AddGroup(MetaDataAttr.AttrTypes.Project, "Home");
							AddGroup(MetaDataAttr.AttrTypes.Project, "School");
							AddGroup(MetaDataAttr.AttrTypes.Project, "Volunteer Work");
							AddGroup(MetaDataAttr.AttrTypes.Project, "Medical");
							AddGroup(MetaDataAttr.AttrTypes.Project, "Banking");

							break;
						
						case "Marketing":
						
							AddGroup(MetaDataAttr.AttrTypes.Grouping, "Press Contacts");
							AddGroup(MetaDataAttr.AttrTypes.Grouping, "Marketing Service Vendors");

							AddGroup(MetaDataAttr.AttrTypes.Project, "Proposals");
							AddGroup(MetaDataAttr.AttrTypes.Project, "Marketing");
							AddGroup(MetaDataAttr.AttrTypes.Project, "Public Relations");
							AddGroup(MetaDataAttr.AttrTypes.Project, "Advertising");
							AddGroup(MetaDataAttr.AttrTypes.Project, "Trade Shows");
							AddGroup(MetaDataAttr.AttrTypes.Project, "Sales");

							break;
						
						case "HR":
						
							AddGroup(MetaDataAttr.AttrTypes.Grouping, "Candidates");

							AddGroup(MetaDataAttr.AttrTypes.Project, "Jobs");
							AddGroup(MetaDataAttr.AttrTypes.Project, "Old Job Files");

							break;
						
						case "Finance":
						
							AddGroup(MetaDataAttr.AttrTypes.Project, "Finance/Accounting");
							AddGroup(MetaDataAttr.AttrTypes.Project, "Strategic Planning");
							AddGroup(MetaDataAttr.AttrTypes.Project, "Budgeting");
							AddGroup(MetaDataAttr.AttrTypes.Project, "Shareholder Issues");

							AddGroup(MetaDataAttr.AttrTypes.Grouping, "Board of Directors");
							AddGroup(MetaDataAttr.AttrTypes.Grouping, "Executives");

							break;
						

						case "Legal":
						
							AddGroup(MetaDataAttr.AttrTypes.Grouping, "Law Firm Contacts");

							AddGroup(MetaDataAttr.AttrTypes.Project, "Pending Cases");
							AddGroup(MetaDataAttr.AttrTypes.Project, "Current Cases");
							AddGroup(MetaDataAttr.AttrTypes.Project, "Old Case Files");

							break;
						

						case "Account Management":
						
							AddGroup(MetaDataAttr.AttrTypes.Project, "Leads");
							AddGroup(MetaDataAttr.AttrTypes.Project, "Hot Leads");
							AddGroup(MetaDataAttr.AttrTypes.Project, "Pending Accounts");
							AddGroup(MetaDataAttr.AttrTypes.Project, "New Accounts");
							AddGroup(MetaDataAttr.AttrTypes.Project, "Old Accounts");

							break;
						
						default:
							break;
					}
				}
				return 1;
			}

			catch (Exception ex)
			{
				ExceptionManager.Publish(new ApplicationException("Error in autogroup", ex));
				throw ex;
			}
		}

		/// <summary>
		/// Helper used by UpdateGroup with an explicit manager. Unless categoryName is exactly
		/// "CALENDAR", it must parse as an AttrTypes name (case ignored), or Enum.Parse throws and
		/// the error is published and rethrown. The label comes from GetAttrTypeDisplayName, or is
		/// "Calendar". When folderType is None the type is sought as "MDAttr_" plus the name, e.g.
		/// "MDAttr_Website", and stays None if absent. The new folder is attached under
		/// parentFolder and returned.
		/// </summary>
		MetaDataFolder CreateCategoryFolderFromName(string categoryName, MetaDataFolder parentFolder, string indexId, MetaDataFolderType folderType, MetaDataManager dataMgr)
		{
			try
			{
				MetaDataAttr.AttrTypes categoryType = MetaDataAttr.AttrTypes.None;

				if (!categoryName.Equals("CALENDAR"))
				{
					categoryType = (MetaDataAttr.AttrTypes)Enum.Parse(typeof(MetaDataAttr.AttrTypes), categoryName, true);
				}

				string categoryLabel = null;

				MetaDataFolderType mdft = folderType;

				if (!categoryName.Equals("CALENDAR"))
				{
					categoryLabel = MetaDataAttr.GetAttrTypeDisplayName(categoryType);
				}
				else
				{
					categoryLabel = "Calendar";
				}
				
				if (folderType == MetaDataFolderType.None)
				{
					try 
					{
						mdft = (MetaDataFolderType)Enum.Parse(typeof(MetaDataFolderType), "MDAttr_" + categoryName, true);
					}
					
					catch
					{
					}
				}

				MetaDataFolder folder = dataMgr.CreateFolder(categoryLabel, mdft, indexId);
				
				dataMgr.AttachSubFolderToFolder(parentFolder.FolderId, folder.FolderId);
				
				return folder;
			
			}
			catch (Exception ex)
			{
				ExceptionManager.Publish(new ApplicationException("Error creating category folder", ex));
				throw ex;
			}
		}

		/// <summary>
		/// Works like the five-argument form but uses the class's manager and forces
		/// MDSpecial_Calendar for "CALENDAR". For None it looks for
		/// "MDFolder_&lt;name&gt;_Attributes", e.g. "MDFolder_Person_Attributes", falling back to
		/// MDFolder_Attributes rather than None.
		/// </summary>
		MetaDataFolder CreateCategoryFolderFromName(string categoryName, MetaDataFolder parentFolder, string indexId, MetaDataFolderType folderType)
		{
			try
			{
				MetaDataAttr.AttrTypes categoryType = MetaDataAttr.AttrTypes.None;

				if (!categoryName.Equals("CALENDAR"))
				{
					categoryType = (MetaDataAttr.AttrTypes)Enum.Parse(typeof(MetaDataAttr.AttrTypes), categoryName, true);
				}

				string categoryLabel = null;

				MetaDataFolderType mdft = folderType;

				if (!categoryName.Equals("CALENDAR"))
				{
					categoryLabel = MetaDataAttr.GetAttrTypeDisplayName(categoryType);
				}
				else
				{
					categoryLabel = "Calendar";
					// Setting folderType as well keeps the None check below from replacing the
					// calendar type.
					folderType = MetaDataFolderType.MDSpecial_Calendar;
					mdft = folderType;
				}
				
				if (folderType == MetaDataFolderType.None)
				{
					try 
					{
						mdft = (MetaDataFolderType)Enum.Parse(typeof(MetaDataFolderType), "MDFolder_" + categoryName + "_Attributes", true);
					}
					catch
					{
						mdft = MetaDataFolderType.MDFolder_Attributes;
					}
				}

				MetaDataFolder folder = dataMgr.CreateFolder(categoryLabel, mdft, indexId);
				
				dataMgr.AttachSubFolderToFolder(parentFolder.FolderId, folder.FolderId);
				
				return folder;
			}
			catch (Exception ex)
			{
				ExceptionManager.Publish(new ApplicationException("Error creating category folder", ex));
				throw ex;
			}
		}
		
		#region Events
		/// <summary>
		/// CreateMetaDataFolders raises FolderScanStart once with the planned count and
		/// FolderItemScanStart for each step message. It raises FolderItemGroupScanStart with a
		/// group's item count, FolderItemGroupScanFinish after groups, ScanMessage for
		/// related-contact steps and FolderFinishedScan with the final tally; ThreadError is raised
		/// on failure.
		/// </summary>
		public delegate void FolderItemScanStartHandler(object sender, FolderItemScanStartArgs e);
		public event FolderItemScanStartHandler FolderItemScanStart;

		public delegate void FolderScanStartHandler(object sender, FolderStartScanArgs e);
		public event FolderScanStartHandler FolderScanStart;

		public delegate void ScanMessageHandler(object sender, ScanMessageArgs e);
		public event ScanMessageHandler ScanMessage;

		public delegate void FolderFinishedScanHandler(object sender, FolderFinishedScanArgs e);
		public event FolderFinishedScanHandler FolderFinishedScan;

		public delegate void FolderItemGroupScanStartHandler(object sender, FolderItemGroupScanStartArgs e);
		public event FolderItemGroupScanStartHandler FolderItemGroupScanStart;

		public delegate void FolderItemGroupScanFinishHandler(object sender, EventArgs e);
		public event FolderItemGroupScanFinishHandler FolderItemGroupScanFinish;

		public event MetaDataExceptionManagement.ThreadErrorHandler ThreadError;

		/// <summary>
		/// Carries the progress text passed to TriggerItemScanEvent.
		/// </summary>
		public class FolderItemScanStartArgs : EventArgs
		{
			string itemName;

			public FolderItemScanStartArgs (string message)
			{
				try
				{
					itemName = message;
				}
				catch (Exception exc)
				{
					ExceptionHandler.HandleMethodException("Error creating outlook item scan args", exc);

					throw exc;
				}
			}
			public string Message
			{
				get
				{
					return itemName;
				}
			}
		}

		/// <summary>
		/// Carries the text for ScanMessage, raised from TriggerScanMessageEvent.
		/// </summary>
		public class ScanMessageArgs : EventArgs
		{
			string itemName;

			public ScanMessageArgs (string message)
			{
				try
				{
					itemName = message;
				}
				catch (Exception exc)
				{
					ExceptionHandler.HandleMethodException("Error creating outlook item scan args", exc);

					throw exc;
				}
			}
			public string Message
			{
				get
				{
					return itemName;
				}
			}
		}

		/// <summary>
		/// Number of items in the group about to be processed, e.g. 26 for the alphabet.
		/// </summary>
		public class FolderItemGroupScanStartArgs : EventArgs
		{
			int groupCount;

			public FolderItemGroupScanStartArgs (int itemCount)
			{
				try
				{
					groupCount = itemCount;
				}
				catch (Exception exc)
				{
					ExceptionHandler.HandleMethodException("Error creating outlook item scan args", exc);

					throw exc;
				}
			}

			public int ItemCount
			{
				get
				{
					return groupCount;
				}
			}
		}

		/// <summary>
		/// Planned step count; CreateMetaDataFolders passes 12.
		/// </summary>
		public class FolderStartScanArgs : EventArgs
		{
			int itemProcess;

			public FolderStartScanArgs(int itemsToProcess)
			{
				itemProcess = itemsToProcess;
			}

			public int ItemsToProcess
			{
				get
				{
					return itemProcess;
				}
			}
		}

		/// <summary>
		/// Value of itemsProcessed at the end of a build that completed.
		/// </summary>
		public class FolderFinishedScanArgs : EventArgs
		{
			int itemProcessedCount;

			public FolderFinishedScanArgs(int itemsProcessed)
			{
				itemProcessedCount = itemsProcessed;
			}

			public int ItemsProcessed
			{
				get
				{
					return itemProcessedCount;
				}
			}
		}

		/// <summary>
		/// Raises FolderItemGroupScanStart only when a handler is attached. An exception from a
		/// handler is published and rethrown, and inside CreateMetaDataFolders that ends the build.
		/// </summary>
		void TriggerItemGroupScanEvent (int itemCount)
		{
			try
			{
				if (this.FolderItemGroupScanStart != null)
				{
					FolderItemGroupScanStartArgs fisID = new FolderItemGroupScanStartArgs(itemCount);
					
					this.FolderItemGroupScanStart(this, fisID);
				}
			}
			catch (Exception exc)
			{
				ExceptionManager.Publish(new ApplicationException("Error triggering item scan event", exc));
				throw exc;
			}
		}
		/// <summary>
		/// Same pattern for FolderItemScanStart: nothing happens without a handler, and handler
		/// errors are published and rethrown.
		/// </summary>
		void TriggerItemScanEvent (string message)
		{
			try
			{
				if (this.FolderItemScanStart != null)
				{
					FolderItemScanStartArgs fisID = new FolderItemScanStartArgs(message);
					
					this.FolderItemScanStart(this, fisID);
				}
			}
			catch (Exception exc)
			{
				ExceptionManager.Publish(new ApplicationException("Error triggering item scan event", exc));
				throw exc;
			}
		}
		/// <summary>
		/// Same pattern for ScanMessage, used for the Related Contacts messages.
		/// </summary>
		void TriggerScanMessageEvent (string message)
		{
			try
			{
				if (this.ScanMessage != null)
				{
					ScanMessageArgs smID = new ScanMessageArgs(message);

					this.ScanMessage(this, smID);
				}
			}
			catch (Exception exc)
			{
				ExceptionManager.Publish(new ApplicationException("Error triggering item scan event", exc));
				throw exc;
			}
		}

		/// <summary>
		/// Uses index "ROOT" and None, so the folder type is derived from the category name.
		/// </summary>
		MetaDataFolder CreateCategoryFolder(MetaDataAttr.AttrTypes category, MetaDataFolder parentFolder)
		{
			return CreateCategoryFolder(category, parentFolder, "ROOT", MetaDataFolderType.None);
		}
		
		/// <summary>
		/// Keeps the given index id and derives the folder type from the category name.
		/// </summary>
		MetaDataFolder CreateCategoryFolder(MetaDataAttr.AttrTypes category, MetaDataFolder parentFolder, string indexId)
		{
			return CreateCategoryFolder(category, parentFolder, indexId, MetaDataFolderType.None);
		}

		/// <summary>
		/// Creates a folder labelled with the category's display name and attaches it under
		/// parentFolder. With folderType None it looks for the member
		/// "MDFolder_&lt;name&gt;_Attributes", e.g. "MDFolder_EmailAddress_Attributes" for
		/// EmailAddress, and leaves mdft as None if there is none. Errors are published and
		/// rethrown.
		/// </summary>
		MetaDataFolder CreateCategoryFolder(MetaDataAttr.AttrTypes category, MetaDataFolder parentFolder, string indexId, MetaDataFolderType folderType)
		{
			try
			{
				MetaDataFolderType mdft = folderType;

				string categoryName = Enum.GetName(typeof(MetaDataAttr.AttrTypes), category);
				
				string categoryLabel = MetaDataAttr.GetAttrTypeDisplayName(category);
				
				if (folderType == MetaDataFolderType.None)
				{
					try
					{
						mdft = (MetaDataFolderType)Enum.Parse(typeof(MetaDataFolderType), "MDFolder_" + categoryName + "_Attributes", true);
					}
					catch
					{
					}
				}

				MetaDataFolder folder = dataMgr.CreateFolder(categoryLabel, mdft, indexId);
				
				dataMgr.AttachSubFolderToFolder(parentFolder.FolderId, folder.FolderId);
				
				return folder;
			}
			catch (Exception ex)
			{
				ExceptionManager.Publish(new ApplicationException("Error creating category folder", ex));
				throw ex;
			}
		}

		/// <summary>
		/// Publishes the exception, wrapped with errorMessage when one is given, then raises
		/// ThreadError with the same message and exception if a handler is attached; it does not
		/// rethrow.
		/// </summary>
		void HandleThreadError(string errorMessage, Exception exception)
		{
			if (errorMessage != null)
			{
				ExceptionManager.Publish(new ApplicationException(errorMessage, exception));
			}

			else 
			{
				ExceptionManager.Publish(exception);
			}

			if (this.ThreadError != null)
			{
				ThreadErrorArgs errorArgs = new ThreadErrorArgs(errorMessage, exception);
				this.ThreadError(this, errorArgs);
			}
		}

		#endregion
	}
}
