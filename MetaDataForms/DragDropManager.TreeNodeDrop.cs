/*
 * Applies a tree node dropped onto another tree node, choosing the action by the target's nodeType
 * first and the source's nodeType second. Most pairs add a MetaDataFolderHierarchy link from
 * target to source with a fresh Guid, or create a named subfolder under the target and link it
 * when no subfolder of that name is found. Other pairs re-parent the source with
 * UpdateFolderParents and take it out of the view, or build synonym or merge rules through
 * ruleServer and a MetaDataRuleEnforcer. The method reads the instance fields db, ruleServer,
 * lViewHandler and tViewHandler, and AddDraggedSubFolders carries sub-folders across in account
 * and contact merges. Any exception is reported through HandleMethodException and then rethrown.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using MetaDataServices;

using System.Windows.Forms;

namespace MetaDataForms
{
	public partial class DragDropManager
	{

		#region public methods

		/// <summary>
		/// Handles the drop of sourceNode onto targetNode and returns nothing. A pair of types with
		/// no matching case reaches a plain break and changes nothing, so callers learn the outcome
		/// only from the tree, from the view handler notices and from any exception that is
		/// rethrown. The code reads targetNode and sourceNode before any null test, so both nodes
		/// must be given.
		/// </summary>
		public void DragDropTreeNode(ExplorerNode targetNode, ExplorerNode sourceNode)
		{
			// The whole dispatch sits inside one try, so an exception from db, ruleServer, a
			// message box or the tree is reported through HandleMethodException before it reaches
			// the caller.
			try
			{
				// Target and source attributes. Only the synonym and merge branches fill them,
				// through GetAttrById on each node's uniqueId, and a rule is built only when both
				// come back non-null.
				MetaDataServices.MetaDataAttr mattr = null;
				MetaDataServices.MetaDataAttr sattr = null;

				// The EMAIL, IDENTIFIER, PHONE and SERVICEID cases set these two values and then
				// jump to the COMPANY case. That case fills in company defaults only while
				// displayname is still null. The values are declared outside the switch so that
				// they survive the goto.
				string displayname = null;
				MetaDataFolderType foldertype = MetaDataFolderType.UNKNOWN;

				// One enforcer is built from db and ruleServer on every drop. Only the synonym and
				// merge branches call ApplySynonymToIndexes or ApplyMergeRule on it.
				MetaDataServices.MetaDataRuleEnforcer mre = new MetaDataRuleEnforcer(this.db, this.ruleServer);

				// Each group of target types switches on the source's type in turn. A source type
				// that is not listed under its target group is ignored without any message.
				switch (targetNode.nodeType)
				{
					case MetaDataFolderType.ROOT:
					case MetaDataFolderType.MDFolder_SubDirectories:
						// Only the two top nodes whose indexId is ROOT take drops here. The
						// indexId null test comes first so that Equals is never called on null;
						// other nodes of these types go to the Contacts and Scanned Content check
						// below.
						if (targetNode.indexId != null && targetNode.indexId.Equals("ROOT"))
						{
							// The instance string.Equals is ordinal and case-sensitive, so only
							// the exact titles Groupings and Projects take a drop. A grouping-type
							// source is accepted only under Groupings, and a project-type source
							// only under Projects.
							if (targetNode.Text.Equals("Groupings"))
							{
								switch (sourceNode.nodeType)
								{
									case MetaDataFolderType.CATEGORY_GROUPING:
									case MetaDataFolderType.TOPIC_GROUPING:
									case MetaDataFolderType.RELATED_GROUPING:
									case MetaDataFolderType.MDAttr_Grouping_Directory:
										// The source's parents are set to an array holding only
										// the target's uniqueId, and the node is then removed from
										// the tree. Under the ROOT node this is handled as a move,
										// not as an extra link.
										this.db.UpdateFolderParents(sourceNode.uniqueId, new string[] { targetNode.uniqueId });

										// The list-view handler comes first. tViewHandler is told
										// only when lViewHandler is null, neither is told when
										// both are null, and the node is removed from the tree in
										// every case.
										if (this.lViewHandler != null)
										{
											UpdateCallerArgs lca = new UpdateCallerArgs("REMOVETREENODEITEM", sourceNode);
											this.lViewHandler.OnUpdateCaller(lca);
										}
										else if (this.tViewHandler != null)
											this.tViewHandler.UpdateCaller(this, new TreeViewDataHandler.UpdateCallerArgs("REMOVETREENODEITEM", sourceNode));
										sourceNode.Remove();
										break;
								}
							}
							else if (targetNode.Text.Equals("Projects"))
							{
								// Works like the Groupings branch above, for the four project
								// folder types.
								switch (sourceNode.nodeType)
								{
									case MetaDataFolderType.COMPANIES_PROJECTS:
									case MetaDataFolderType.CONTACTS_PROJECTS:
									case MetaDataFolderType.IDENTIFIERS_PROJECTS:
									case MetaDataFolderType.MDAttr_Project_Directory:
										this.db.UpdateFolderParents(sourceNode.uniqueId, new string[] { targetNode.uniqueId });

										if (this.lViewHandler != null)
										{
											UpdateCallerArgs lca = new UpdateCallerArgs("REMOVETREENODEITEM", sourceNode);
											this.lViewHandler.OnUpdateCaller(lca);
										}
										else if (this.tViewHandler != null)
											this.tViewHandler.UpdateCaller(this, new TreeViewDataHandler.UpdateCallerArgs("REMOVETREENODEITEM", sourceNode));
										sourceNode.Remove();
										break;
								}
							}
						}
						else if (targetNode.Parent != null)
						{
							//--->	Dropped on a sub-container, use its owner instead
							if (targetNode.Text.Equals("Contacts") || targetNode.Text.Equals("Scanned Content"))
							{
								// The target becomes the parent of the Contacts or Scanned Content
								// node. The goto then jumps back into the outer switch at that
								// parent's group, so a drop on an account's or contact's Contacts
								// node acts like a drop on the owner.
								targetNode = (ExplorerNode)targetNode.Parent;
								// All three contact variants jump to the CONTACT label. Those
								// labels share one section, so the contact handling runs with the
								// parent as target.
								if (targetNode.nodeType == MetaDataFolderType.CONTACT || targetNode.nodeType == MetaDataFolderType.CONTACT_JUNK || targetNode.nodeType == MetaDataFolderType.CONTACT_HIDDEN)
								{
									goto case MetaDataFolderType.CONTACT;
								}
								if (targetNode.nodeType == MetaDataFolderType.ACCOUNT || targetNode.nodeType == MetaDataFolderType.ACCOUNT_JUNK)
								{
									goto case MetaDataFolderType.ACCOUNT;
								}
								// The hidden account is tested on its own but jumps to the same
								// ACCOUNT section as the other two account types.
								if (targetNode.nodeType == MetaDataFolderType.ACCOUNT_HIDDEN)
								{
									goto case MetaDataFolderType.ACCOUNT;
								}
							}
						}
						// Reached when the parent has another type, the title differs, or the node
						// has no parent; in each case nothing is written.
						break;

					case MetaDataFolderType.FOLDER:
					case MetaDataFolderType.MDSpecial_Workspace:
						// A folder or workspace target only gains links and new subfolders.
						// Nothing in this branch removes the source node or builds a synonym or
						// merge rule, so the source also stays where it was.
						switch (sourceNode.nodeType)
						{
							case MetaDataFolderType.INDEXEMAIL:
							case MetaDataFolderType.INDEXEMAIL_ATTACH:
								{
									// Each link record gets a new Guid as its id. The target's id
									// goes in the second argument and the dragged item's id in the
									// third, the order used by every MetaDataFolderHierarchy built
									// in this method.
									Guid uid = System.Guid.NewGuid();
									MetaDataServices.MetaDataFolderHierarchy hierarchy =
										new MetaDataFolderHierarchy(uid.ToString(), targetNode.uniqueId, sourceNode.uniqueId);
									this.db.DeleteObject(hierarchy);
									this.db.InsertObject(hierarchy);
								}
								break;
							// The remaining index types get the same direct link as e-mail
							// indexes, under a separate group of labels.
							case MetaDataFolderType.INDEXPHONE:
							case MetaDataFolderType.INDEXSERVICEID:
							case MetaDataFolderType.INDEXHF:
							case MetaDataFolderType.INDEXCUSTOM:
							case MetaDataFolderType.INDEXRSS:
							case MetaDataFolderType.INDEXACT:
							case MetaDataFolderType.INDEXWEB:
								{
									Guid uid = System.Guid.NewGuid();
									MetaDataServices.MetaDataFolderHierarchy hierarchy =
										new MetaDataFolderHierarchy(uid.ToString(), targetNode.uniqueId, sourceNode.uniqueId);
									this.db.DeleteObject(hierarchy);
									this.db.InsertObject(hierarchy);
								}
								break;

							//--->	Addresses
							case MetaDataFolderType.COUNTRY:
							case MetaDataFolderType.COUNTRY_HIDDEN:
							case MetaDataFolderType.COUNTRY_JUNK:
							case MetaDataFolderType.CITY:
							case MetaDataFolderType.CITY_HIDDEN:
							case MetaDataFolderType.CITY_JUNK:
							case MetaDataFolderType.STATE:
							case MetaDataFolderType.STATE_HIDDEN:
							case MetaDataFolderType.STATE_JUNK:
							case MetaDataFolderType.POSTALCODE:
							case MetaDataFolderType.POSTALCODE_HIDDEN:
							case MetaDataFolderType.POSTALCODE_JUNK:
							case MetaDataFolderType.ADDRESS_DOMESTIC:
							case MetaDataFolderType.ADDRESS_DOMESTIC_HIDDEN:
							case MetaDataFolderType.ADDRESS_DOMESTIC_JUNK:
								{
									// The name starts as the source's text. For states and cities
									// it is extended with attributes found under the source's
									// indexId; the other address types keep the plain text.
									string foldername = sourceNode.Text;
									switch (sourceNode.nodeType)
									{
										case MetaDataFolderType.STATE:
										case MetaDataFolderType.STATE_HIDDEN:
										case MetaDataFolderType.STATE_JUNK:
											{
												// A null list leaves the name as the plain text.
												// When several COUNTRY attributes come back, the
												// loop keeps the last one.
												ArrayList attrs = this.db.GetAttrsByIndexId(sourceNode.indexId);
												if (attrs != null)
												{
													string country = null;
													foreach (MetaDataAttr attr in attrs)
													{
														if (attr.AttrType == MetaDataAttr.AttrTypes.COUNTRY)
														{
															country = attr.AttrName;
														}
													}
													if (country != null)
													{
														// A state node titled Bavaria with a COUNTRY
														// attribute named Germany gives the folder name
														// "Bavaria Germany", joined by one space and no
														// comma.
														foldername = sourceNode.Text + " " + country;
													}
												}
												else
												{
													foldername = sourceNode.Text;
												}
											}
											break;
										case MetaDataFolderType.CITY:
										case MetaDataFolderType.CITY_HIDDEN:
										case MetaDataFolderType.CITY_JUNK:
											{
												ArrayList attrs = this.db.GetAttrsByIndexId(sourceNode.indexId);
												if (attrs != null)
												{
													string country = null;
													string postalcode = null;
													foreach (MetaDataAttr attr in attrs)
													{
														if (attr.AttrType == MetaDataAttr.AttrTypes.COUNTRY)
														{
															country = attr.AttrName;
														}
														else if (attr.AttrType == MetaDataAttr.AttrTypes.POSTALCODE)
														{
															postalcode = attr.AttrName;
														}
													}
													// The postal code goes in front and the country
													// after a comma. A city Springfield with POSTALCODE
													// 12345 and COUNTRY USA becomes "12345 Springfield,
													// USA"; with only the country it becomes
													// "Springfield, USA".
													foldername = sourceNode.Text;
													if (postalcode != null)
													{
														foldername = postalcode + " " + foldername;
													}
													if (country != null)
													{
														foldername = foldername + ", " + country;
													}
												}
												else
												{
													foldername = sourceNode.Text;
												}
											}
											break;
										default:
											// Countries, postal codes and domestic addresses are
											// named by their text alone.
											foldername = sourceNode.Text;
											break;
									}

									// The existing subfolder is looked up by the composed
									// foldername it was made under, so an address folder is only
									// created when no subfolder with that name exists.
									MetaDataServices.MetaDataFolder nfolder = this.db.GetSubFolderByName(targetNode.uniqueId, foldername);
									if (nfolder == null)
									{
										Guid uid = System.Guid.NewGuid();
										// The new folder keeps the source's nodeType and indexId
										// under the composed name. When a folder of that name
										// already exists, nothing is written at all, not even a
										// link.
										nfolder = new MetaDataFolder(uid.ToString(),
											foldername,
											sourceNode.nodeType,
											sourceNode.indexId);
										//--->	Delete the object first to prevent duplicate
										this.db.DeleteObject(nfolder);
										this.db.InsertObject(nfolder);
										uid = System.Guid.NewGuid();
										// This link ties the new folder to the target, not the
										// source node itself, so the source keeps its own place.
										MetaDataServices.MetaDataFolderHierarchy hierarchy =
											new MetaDataFolderHierarchy(uid.ToString(), targetNode.uniqueId, nfolder.FolderId);
										this.db.DeleteObject(hierarchy);
										this.db.InsertObject(hierarchy);
									}
								}
								break;

							// Project and grouping folders dropped on a plain folder are linked as
							// they are. Their existing parents are not passed to any call here,
							// unlike the move under the ROOT node.
							case MetaDataFolderType.COMPANIES_PROJECTS:
							case MetaDataFolderType.CONTACTS_PROJECTS:
							case MetaDataFolderType.IDENTIFIERS_PROJECTS:
							case MetaDataFolderType.CATEGORY_GROUPING:
							case MetaDataFolderType.TOPIC_GROUPING:
							case MetaDataFolderType.RELATED_GROUPING:
							case MetaDataFolderType.MDAttr_Grouping_Directory:
							case MetaDataFolderType.MDAttr_Project_Directory:
								{
									Guid uid = System.Guid.NewGuid();
									MetaDataServices.MetaDataFolderHierarchy hierarchy =
										new MetaDataFolderHierarchy(uid.ToString(), targetNode.uniqueId, sourceNode.uniqueId);
									this.db.DeleteObject(hierarchy);
									this.db.InsertObject(hierarchy);
								}
								break;

							case MetaDataFolderType.COMPANY:
							case MetaDataFolderType.COMPANY_HIDDEN:
							case MetaDataFolderType.COMPANY_JUNK:
							case MetaDataFolderType.EMAIL:
							case MetaDataFolderType.EMAIL_HIDDEN:
							case MetaDataFolderType.EMAIL_JUNK:
							case MetaDataFolderType.PHONE:
							case MetaDataFolderType.PHONE_HIDDEN:
							case MetaDataFolderType.PHONE_JUNK:
							case MetaDataFolderType.SERVICEID:
							case MetaDataFolderType.SERVICEID_HIDDEN:
							case MetaDataFolderType.SERVICEID_JUNK:
								{
									// These sources are matched by their displayed text. Two
									// sources with the same text therefore share one subfolder
									// under a given target, and the second drop writes nothing.
									MetaDataServices.MetaDataFolder nfolder = this.db.GetSubFolderByName(targetNode.uniqueId, sourceNode.Text);
									if (nfolder == null)
									{
										Guid uid = System.Guid.NewGuid();
										nfolder = new MetaDataFolder(uid.ToString(),
											sourceNode.Text,
											sourceNode.nodeType,
											sourceNode.indexId);
										//--->	Delete the object first to prevent duplicate
										this.db.DeleteObject(nfolder);
										this.db.InsertObject(nfolder);
										uid = System.Guid.NewGuid();
										MetaDataServices.MetaDataFolderHierarchy hierarchy =
											new MetaDataFolderHierarchy(uid.ToString(), targetNode.uniqueId, nfolder.FolderId);
										this.db.DeleteObject(hierarchy);
										this.db.InsertObject(hierarchy);
									}
								}
								break;

							// Accounts and contacts are linked directly as themselves, not through
							// a copied subfolder.
							case MetaDataFolderType.ACCOUNT:
							case MetaDataFolderType.ACCOUNT_HIDDEN:
							case MetaDataFolderType.ACCOUNT_JUNK:
								{
									Guid uid = System.Guid.NewGuid();
									MetaDataServices.MetaDataFolderHierarchy hierarchy =
										new MetaDataFolderHierarchy(uid.ToString(), targetNode.uniqueId, sourceNode.uniqueId);
									this.db.DeleteObject(hierarchy);
									this.db.InsertObject(hierarchy);
								}
								break;

							case MetaDataFolderType.CONTACT:
							case MetaDataFolderType.CONTACT_HIDDEN:
							case MetaDataFolderType.CONTACT_JUNK:
								{
									Guid uid = System.Guid.NewGuid();
									MetaDataServices.MetaDataFolderHierarchy hierarchy =
										new MetaDataFolderHierarchy(uid.ToString(), targetNode.uniqueId, sourceNode.uniqueId);
									this.db.DeleteObject(hierarchy);
									this.db.InsertObject(hierarchy);
								}
								break;

							case MetaDataFolderType.IDENTIFIER:
							case MetaDataFolderType.IDENTIFIER_HIDDEN:
							case MetaDataFolderType.FOLDERHF:
								{
									Guid uid = System.Guid.NewGuid();
									// Identifiers always get a new folder of type FOLDERHF named
									// after the source text, whatever the source's own type was.
									// Unlike the company branch, no GetSubFolderByName check comes
									// before the insert.
									MetaDataServices.MetaDataFolder nfolder =
										new MetaDataFolder(uid.ToString(), sourceNode.Text,
											MetaDataFolderType.FOLDERHF,
											sourceNode.indexId);
									this.db.DeleteObject(nfolder);
									this.db.InsertObject(nfolder);
									uid = System.Guid.NewGuid();
									MetaDataServices.MetaDataFolderHierarchy hierarchy =
										new MetaDataFolderHierarchy(uid.ToString(), targetNode.uniqueId, nfolder.FolderId);
									this.db.DeleteObject(hierarchy);
									this.db.InsertObject(hierarchy);
								}
								break;
						}
						break;

					case MetaDataFolderType.COMPANIES_PROJECTS:
					case MetaDataFolderType.CONTACTS_PROJECTS:
					case MetaDataFolderType.IDENTIFIERS_PROJECTS:
					case MetaDataFolderType.MDAttr_Project_Directory:
						// Project targets take the same index, address and identifier sources as
						// folder targets. Here, however, project sources may be moved, company,
						// account and contact sources also build a synonym, and identifier sources
						// also copy attributes to common indexes.
						switch (sourceNode.nodeType)
						{
							case MetaDataFolderType.INDEXEMAIL:
							case MetaDataFolderType.INDEXEMAIL_ATTACH:
								{
									Guid uid = System.Guid.NewGuid();
									MetaDataServices.MetaDataFolderHierarchy hierarchy =
										new MetaDataFolderHierarchy(uid.ToString(), targetNode.uniqueId, sourceNode.uniqueId);
									this.db.DeleteObject(hierarchy);
									this.db.InsertObject(hierarchy);
								}
								break;
							case MetaDataFolderType.INDEXPHONE:
							case MetaDataFolderType.INDEXSERVICEID:
							case MetaDataFolderType.INDEXHF:
							case MetaDataFolderType.INDEXCUSTOM:
							case MetaDataFolderType.INDEXRSS:
							case MetaDataFolderType.INDEXACT:
							case MetaDataFolderType.INDEXWEB:
								{
									Guid uid = System.Guid.NewGuid();
									MetaDataServices.MetaDataFolderHierarchy hierarchy =
										new MetaDataFolderHierarchy(uid.ToString(), targetNode.uniqueId, sourceNode.uniqueId);
									this.db.DeleteObject(hierarchy);
									this.db.InsertObject(hierarchy);
								}
								break;

							//--->	Addresses
							case MetaDataFolderType.COUNTRY:
							case MetaDataFolderType.COUNTRY_HIDDEN:
							case MetaDataFolderType.COUNTRY_JUNK:
							case MetaDataFolderType.CITY:
							case MetaDataFolderType.CITY_HIDDEN:
							case MetaDataFolderType.CITY_JUNK:
							case MetaDataFolderType.STATE:
							case MetaDataFolderType.STATE_HIDDEN:
							case MetaDataFolderType.STATE_JUNK:
							case MetaDataFolderType.POSTALCODE:
							case MetaDataFolderType.POSTALCODE_HIDDEN:
							case MetaDataFolderType.POSTALCODE_JUNK:
							case MetaDataFolderType.ADDRESS_DOMESTIC:
							case MetaDataFolderType.ADDRESS_DOMESTIC_HIDDEN:
							case MetaDataFolderType.ADDRESS_DOMESTIC_JUNK:
								{
									// The folder name is composed exactly as for folder targets:
									// the state text plus a space and the country, or the city
									// with an optional postal code in front and ", country" after.
									string foldername = sourceNode.Text;
									switch (sourceNode.nodeType)
									{
										case MetaDataFolderType.STATE:
										case MetaDataFolderType.STATE_HIDDEN:
										case MetaDataFolderType.STATE_JUNK:
											{
												ArrayList attrs = this.db.GetAttrsByIndexId(sourceNode.indexId);
												if (attrs != null)
												{
													string country = null;
													foreach (MetaDataAttr attr in attrs)
													{
														if (attr.AttrType == MetaDataAttr.AttrTypes.COUNTRY)
														{
															country = attr.AttrName;
														}
													}
													if (country != null)
													{
														foldername = sourceNode.Text + " " + country;
													}
												}
												else
												{
													foldername = sourceNode.Text;
												}
											}
											break;
										case MetaDataFolderType.CITY:
										case MetaDataFolderType.CITY_HIDDEN:
										case MetaDataFolderType.CITY_JUNK:
											{
												ArrayList attrs = this.db.GetAttrsByIndexId(sourceNode.indexId);
												if (attrs != null)
												{
													string country = null;
													string postalcode = null;
													foreach (MetaDataAttr attr in attrs)
													{
														if (attr.AttrType == MetaDataAttr.AttrTypes.COUNTRY)
														{
															country = attr.AttrName;
														}
														else if (attr.AttrType == MetaDataAttr.AttrTypes.POSTALCODE)
														{
															postalcode = attr.AttrName;
														}
													}
													foldername = sourceNode.Text;
													if (postalcode != null)
													{
														foldername = postalcode + " " + foldername;
													}
													if (country != null)
													{
														foldername = foldername + ", " + country;
													}
												}
												else
												{
													foldername = sourceNode.Text;
												}
											}
											break;
										default:
											foldername = sourceNode.Text;
											break;
									}

									// If a subfolder of that name already exists under the
									// project, nothing is written for this address drop.
									MetaDataServices.MetaDataFolder nfolder = this.db.GetSubFolderByName(targetNode.uniqueId, foldername);
									if (nfolder == null)
									{
										Guid uid = System.Guid.NewGuid();
										nfolder = new MetaDataFolder(uid.ToString(),
											foldername,
											sourceNode.nodeType,
											sourceNode.indexId);
										//--->	Delete the object first to prevent duplicate
										this.db.DeleteObject(nfolder);
										this.db.InsertObject(nfolder);
										uid = System.Guid.NewGuid();
										MetaDataServices.MetaDataFolderHierarchy hierarchy =
											new MetaDataFolderHierarchy(uid.ToString(), targetNode.uniqueId, nfolder.FolderId);
										this.db.DeleteObject(hierarchy);
										this.db.InsertObject(hierarchy);
									}
								}
								break;

							case MetaDataFolderType.COMPANIES_PROJECTS:
							case MetaDataFolderType.CONTACTS_PROJECTS:
							case MetaDataFolderType.IDENTIFIERS_PROJECTS:
							case MetaDataFolderType.MDAttr_Project_Directory:
								// FullPath joins node texts with the tree's PathSeparator, so both
								// tests match only when that separator is a backslash and the top
								// node is titled Jalrolio. A project is linked only when the
								// target lies under Groupings and the source under Projects; any
								// other pair, such as a project dropped within Projects, is moved
								// and removed from the view.
								if (targetNode.FullPath.StartsWith("Jalrolio\\Groupings") && sourceNode.FullPath.StartsWith("Jalrolio\\Projects"))
								{
									Guid uid = System.Guid.NewGuid();
									MetaDataServices.MetaDataFolderHierarchy hierarchy =
										new MetaDataFolderHierarchy(uid.ToString(), targetNode.uniqueId, sourceNode.uniqueId);
									this.db.DeleteObject(hierarchy);
									this.db.InsertObject(hierarchy);
								}
								else
								{
									// The move runs like the one under the ROOT node: the parents
									// are set to the target only, the handlers are told, and the
									// node is removed.
									this.db.UpdateFolderParents(sourceNode.uniqueId, new string[] { targetNode.uniqueId });

									if (this.lViewHandler != null)
									{
										UpdateCallerArgs lca = new UpdateCallerArgs("REMOVETREENODEITEM", sourceNode);
										this.lViewHandler.OnUpdateCaller(lca);
									}
									else if (this.tViewHandler != null)
										this.tViewHandler.UpdateCaller(this, new TreeViewDataHandler.UpdateCallerArgs("REMOVETREENODEITEM", sourceNode));
									sourceNode.Remove();
								}
								break;

							case MetaDataFolderType.CATEGORY_GROUPING:
							case MetaDataFolderType.TOPIC_GROUPING:
							case MetaDataFolderType.RELATED_GROUPING:
							case MetaDataFolderType.MDAttr_Grouping_Directory:
								{
									Guid uid = System.Guid.NewGuid();
									MetaDataServices.MetaDataFolderHierarchy hierarchy =
										new MetaDataFolderHierarchy(uid.ToString(), targetNode.uniqueId, sourceNode.uniqueId);
									this.db.DeleteObject(hierarchy);
									this.db.InsertObject(hierarchy);
								}
								break;

							case MetaDataFolderType.COMPANY:
							case MetaDataFolderType.COMPANY_HIDDEN:
							case MetaDataFolderType.COMPANY_JUNK:
							case MetaDataFolderType.EMAIL:
							case MetaDataFolderType.EMAIL_HIDDEN:
							case MetaDataFolderType.EMAIL_JUNK:
							case MetaDataFolderType.PHONE:
							case MetaDataFolderType.PHONE_HIDDEN:
							case MetaDataFolderType.PHONE_JUNK:
							case MetaDataFolderType.SERVICEID:
							case MetaDataFolderType.SERVICEID_HIDDEN:
							case MetaDataFolderType.SERVICEID_JUNK:
								{
									MetaDataServices.MetaDataFolder nfolder = this.db.GetSubFolderByName(targetNode.uniqueId, sourceNode.Text);
									if (nfolder == null)
									{
										Guid uid = System.Guid.NewGuid();
										nfolder = new MetaDataFolder(uid.ToString(),
											sourceNode.Text,
											sourceNode.nodeType,
											sourceNode.indexId);
										//--->	Delete the object first to prevent duplicate
										this.db.DeleteObject(nfolder);
										this.db.InsertObject(nfolder);
										uid = System.Guid.NewGuid();
										MetaDataServices.MetaDataFolderHierarchy hierarchy =
											new MetaDataFolderHierarchy(uid.ToString(), targetNode.uniqueId, nfolder.FolderId);
										this.db.DeleteObject(hierarchy);
										this.db.InsertObject(hierarchy);
									}
									// The synonym step runs even when the subfolder already
									// existed. When either node has no attribute under its
									// uniqueId, the folder is still linked but no rule is added.
									mattr = this.db.GetAttrById(targetNode.uniqueId);
									sattr = this.db.GetAttrById(sourceNode.uniqueId);
									if (mattr != null && sattr != null)
									{
										// AddSynonym takes the target attribute first and the
										// source second. The rule it returns is applied to the
										// indexes straight away through the enforcer built at the
										// start.
										MetaDataSynonymRule rule = this.ruleServer.AddSynonym(mattr, sattr);
										mre.ApplySynonymToIndexes(rule);
									}
								}
								break;

							case MetaDataFolderType.ACCOUNT:
							case MetaDataFolderType.ACCOUNT_HIDDEN:
							case MetaDataFolderType.ACCOUNT_JUNK:
								{
									Guid uid = System.Guid.NewGuid();
									MetaDataServices.MetaDataFolderHierarchy hierarchy =
										new MetaDataFolderHierarchy(uid.ToString(), targetNode.uniqueId, sourceNode.uniqueId);
									this.db.DeleteObject(hierarchy);
									this.db.InsertObject(hierarchy);
									// Accounts are linked as they are and then get the same
									// synonym step as companies.
									mattr = this.db.GetAttrById(targetNode.uniqueId);
									sattr = this.db.GetAttrById(sourceNode.uniqueId);
									if (mattr != null && sattr != null)
									{
										MetaDataSynonymRule rule = this.ruleServer.AddSynonym(mattr, sattr);
										mre.ApplySynonymToIndexes(rule);
									}
								}
								break;

							case MetaDataFolderType.CONTACT:
							case MetaDataFolderType.CONTACT_HIDDEN:
							case MetaDataFolderType.CONTACT_JUNK:
								{
									Guid uid = System.Guid.NewGuid();
									MetaDataServices.MetaDataFolderHierarchy hierarchy =
										new MetaDataFolderHierarchy(uid.ToString(), targetNode.uniqueId, sourceNode.uniqueId);
									this.db.DeleteObject(hierarchy);
									this.db.InsertObject(hierarchy);
									// Contacts follow the same pattern as accounts: a direct link,
									// then a synonym when both attributes exist.
									mattr = this.db.GetAttrById(targetNode.uniqueId);
									sattr = this.db.GetAttrById(sourceNode.uniqueId);
									if (mattr != null && sattr != null)
									{
										MetaDataSynonymRule rule = this.ruleServer.AddSynonym(mattr, sattr);
										mre.ApplySynonymToIndexes(rule);
									}
								}
								break;

							case MetaDataFolderType.IDENTIFIER:
							case MetaDataFolderType.IDENTIFIER_HIDDEN:
							case MetaDataFolderType.FOLDERHF:
								{
									Guid uid = System.Guid.NewGuid();
									MetaDataServices.MetaDataFolder nfolder =
										new MetaDataFolder(uid.ToString(), sourceNode.Text,
											MetaDataFolderType.FOLDERHF,
											sourceNode.indexId);
									this.db.DeleteObject(nfolder);
									this.db.InsertObject(nfolder);
									uid = System.Guid.NewGuid();
									MetaDataServices.MetaDataFolderHierarchy hierarchy =
										new MetaDataFolderHierarchy(uid.ToString(), targetNode.uniqueId, nfolder.FolderId);
									this.db.DeleteObject(hierarchy);
									this.db.InsertObject(hierarchy);
									// After the new folder is linked, the source's indexId and the
									// target's uniqueId are passed to CopyAttrToCommonIndexes with
									// null as the third argument.
									this.db.CopyAttrToCommonIndexes(sourceNode.indexId, targetNode.uniqueId, null);
								}
								break;
						}
						break;

					case MetaDataFolderType.CATEGORY_GROUPING:
					case MetaDataFolderType.TOPIC_GROUPING:
					case MetaDataFolderType.RELATED_GROUPING:
					case MetaDataFolderType.MDAttr_Grouping_Directory:
						// Grouping targets work like project targets, with the two kinds swapped:
						// project sources are linked as they are, and grouping sources may be
						// moved.
						switch (sourceNode.nodeType)
						{
							case MetaDataFolderType.INDEXEMAIL:
							case MetaDataFolderType.INDEXEMAIL_ATTACH:
								{
									Guid uid = System.Guid.NewGuid();
									MetaDataServices.MetaDataFolderHierarchy hierarchy =
										new MetaDataFolderHierarchy(uid.ToString(), targetNode.uniqueId, sourceNode.uniqueId);
									this.db.DeleteObject(hierarchy);
									this.db.InsertObject(hierarchy);
								}
								break;
							case MetaDataFolderType.INDEXPHONE:
							case MetaDataFolderType.INDEXSERVICEID:
							case MetaDataFolderType.INDEXHF:
							case MetaDataFolderType.INDEXCUSTOM:
							case MetaDataFolderType.INDEXRSS:
							case MetaDataFolderType.INDEXACT:
							case MetaDataFolderType.INDEXWEB:
								{
									Guid uid = System.Guid.NewGuid();
									MetaDataServices.MetaDataFolderHierarchy hierarchy =
										new MetaDataFolderHierarchy(uid.ToString(), targetNode.uniqueId, sourceNode.uniqueId);
									this.db.DeleteObject(hierarchy);
									this.db.InsertObject(hierarchy);
								}
								break;

							//--->	Addresses
							case MetaDataFolderType.COUNTRY:
							case MetaDataFolderType.COUNTRY_HIDDEN:
							case MetaDataFolderType.COUNTRY_JUNK:
							case MetaDataFolderType.CITY:
							case MetaDataFolderType.CITY_HIDDEN:
							case MetaDataFolderType.CITY_JUNK:
							case MetaDataFolderType.STATE:
							case MetaDataFolderType.STATE_HIDDEN:
							case MetaDataFolderType.STATE_JUNK:
							case MetaDataFolderType.POSTALCODE:
							case MetaDataFolderType.POSTALCODE_HIDDEN:
							case MetaDataFolderType.POSTALCODE_JUNK:
							case MetaDataFolderType.ADDRESS_DOMESTIC:
							case MetaDataFolderType.ADDRESS_DOMESTIC_HIDDEN:
							case MetaDataFolderType.ADDRESS_DOMESTIC_JUNK:
								{
									// The name is composed the same way here. A state or city
									// without the matching attributes keeps its plain text.
									string foldername = sourceNode.Text;
									switch (sourceNode.nodeType)
									{
										case MetaDataFolderType.STATE:
										case MetaDataFolderType.STATE_HIDDEN:
										case MetaDataFolderType.STATE_JUNK:
											{
												ArrayList attrs = this.db.GetAttrsByIndexId(sourceNode.indexId);
												if (attrs != null)
												{
													string country = null;
													foreach (MetaDataAttr attr in attrs)
													{
														if (attr.AttrType == MetaDataAttr.AttrTypes.COUNTRY)
														{
															country = attr.AttrName;
														}
													}
													if (country != null)
													{
														foldername = sourceNode.Text + " " + country;
													}
												}
												else
												{
													foldername = sourceNode.Text;
												}
											}
											break;
										case MetaDataFolderType.CITY:
										case MetaDataFolderType.CITY_HIDDEN:
										case MetaDataFolderType.CITY_JUNK:
											{
												ArrayList attrs = this.db.GetAttrsByIndexId(sourceNode.indexId);
												if (attrs != null)
												{
													string country = null;
													string postalcode = null;
													foreach (MetaDataAttr attr in attrs)
													{
														if (attr.AttrType == MetaDataAttr.AttrTypes.COUNTRY)
														{
															country = attr.AttrName;
														}
														else if (attr.AttrType == MetaDataAttr.AttrTypes.POSTALCODE)
														{
															postalcode = attr.AttrName;
														}
													}
													foldername = sourceNode.Text;
													if (postalcode != null)
													{
														foldername = postalcode + " " + foldername;
													}
													if (country != null)
													{
														foldername = foldername + ", " + country;
													}
												}
												else
												{
													foldername = sourceNode.Text;
												}
											}
											break;
										default:
											foldername = sourceNode.Text;
											break;
									}

									MetaDataServices.MetaDataFolder nfolder = this.db.GetSubFolderByName(targetNode.uniqueId, foldername);
									if (nfolder == null)
									{
										Guid uid = System.Guid.NewGuid();
										nfolder = new MetaDataFolder(uid.ToString(),
											foldername,
											sourceNode.nodeType,
											sourceNode.indexId);
										//--->	Delete the object first to prevent duplicate
										this.db.DeleteObject(nfolder);
										this.db.InsertObject(nfolder);
										uid = System.Guid.NewGuid();
										MetaDataServices.MetaDataFolderHierarchy hierarchy =
											new MetaDataFolderHierarchy(uid.ToString(), targetNode.uniqueId, nfolder.FolderId);
										this.db.DeleteObject(hierarchy);
										this.db.InsertObject(hierarchy);
									}
								}
								break;

							case MetaDataFolderType.COMPANIES_PROJECTS:
							case MetaDataFolderType.CONTACTS_PROJECTS:
							case MetaDataFolderType.IDENTIFIERS_PROJECTS:
							case MetaDataFolderType.MDAttr_Project_Directory:
								{
									// Projects dropped on a grouping are always linked, with no
									// path test, which is the reverse of the project-target
									// branch.
									Guid uid = System.Guid.NewGuid();
									MetaDataServices.MetaDataFolderHierarchy hierarchy =
										new MetaDataFolderHierarchy(uid.ToString(), targetNode.uniqueId, sourceNode.uniqueId);
									this.db.DeleteObject(hierarchy);
									this.db.InsertObject(hierarchy);
								}
								break;

							case MetaDataFolderType.CATEGORY_GROUPING:
							case MetaDataFolderType.TOPIC_GROUPING:
							case MetaDataFolderType.RELATED_GROUPING:
							case MetaDataFolderType.MDAttr_Grouping_Directory:
								// The path test mirrors the project branch. A grouping is linked
								// only when the target lies under Jalrolio\Projects and the source
								// under Jalrolio\Groupings; otherwise it is moved.
								if (targetNode.FullPath.StartsWith("Jalrolio\\Projects") && sourceNode.FullPath.StartsWith("Jalrolio\\Groupings"))
								{
									Guid uid = System.Guid.NewGuid();
									MetaDataServices.MetaDataFolderHierarchy hierarchy =
										new MetaDataFolderHierarchy(uid.ToString(), targetNode.uniqueId, sourceNode.uniqueId);
									this.db.DeleteObject(hierarchy);
									this.db.InsertObject(hierarchy);
								}
								else
								{
									// The move here has the same three steps as the other moves:
									// set the parents, tell the handler, and remove the node.
									this.db.UpdateFolderParents(sourceNode.uniqueId, new string[] { targetNode.uniqueId });

									if (this.lViewHandler != null)
									{
										UpdateCallerArgs lca = new UpdateCallerArgs("REMOVETREENODEITEM", sourceNode);
										this.lViewHandler.OnUpdateCaller(lca);
									}
									else if (this.tViewHandler != null)
										this.tViewHandler.UpdateCaller(this, new TreeViewDataHandler.UpdateCallerArgs("REMOVETREENODEITEM", sourceNode));
									sourceNode.Remove();
								}
								break;

							case MetaDataFolderType.COMPANY:
							case MetaDataFolderType.COMPANY_HIDDEN:
							case MetaDataFolderType.COMPANY_JUNK:
							case MetaDataFolderType.EMAIL:
							case MetaDataFolderType.EMAIL_HIDDEN:
							case MetaDataFolderType.EMAIL_JUNK:
							case MetaDataFolderType.PHONE:
							case MetaDataFolderType.PHONE_HIDDEN:
							case MetaDataFolderType.PHONE_JUNK:
							case MetaDataFolderType.SERVICEID:
							case MetaDataFolderType.SERVICEID_HIDDEN:
							case MetaDataFolderType.SERVICEID_JUNK:
								{
									MetaDataServices.MetaDataFolder nfolder = this.db.GetSubFolderByName(targetNode.uniqueId, sourceNode.Text);
									if (nfolder == null)
									{
										Guid uid = System.Guid.NewGuid();
										nfolder = new MetaDataFolder(uid.ToString(),
											sourceNode.Text,
											sourceNode.nodeType,
											sourceNode.indexId);
										//--->	Delete the object first to prevent duplicate
										this.db.DeleteObject(nfolder);
										this.db.InsertObject(nfolder);
										uid = System.Guid.NewGuid();
										MetaDataServices.MetaDataFolderHierarchy hierarchy =
											new MetaDataFolderHierarchy(uid.ToString(), targetNode.uniqueId, nfolder.FolderId);
										this.db.DeleteObject(hierarchy);
										this.db.InsertObject(hierarchy);
									}
									// The synonym step comes after the subfolder step, as it does
									// for project targets.
									mattr = this.db.GetAttrById(targetNode.uniqueId);
									sattr = this.db.GetAttrById(sourceNode.uniqueId);
									if (mattr != null && sattr != null)
									{
										MetaDataSynonymRule rule = this.ruleServer.AddSynonym(mattr, sattr);
										mre.ApplySynonymToIndexes(rule);
									}
								}
								break;

							case MetaDataFolderType.ACCOUNT:
							case MetaDataFolderType.ACCOUNT_HIDDEN:
							case MetaDataFolderType.ACCOUNT_JUNK:
								{
									Guid uid = System.Guid.NewGuid();
									MetaDataServices.MetaDataFolderHierarchy hierarchy =
										new MetaDataFolderHierarchy(uid.ToString(), targetNode.uniqueId, sourceNode.uniqueId);
									this.db.DeleteObject(hierarchy);
									this.db.InsertObject(hierarchy);
									mattr = this.db.GetAttrById(targetNode.uniqueId);
									sattr = this.db.GetAttrById(sourceNode.uniqueId);
									if (mattr != null && sattr != null)
									{
										MetaDataSynonymRule rule = this.ruleServer.AddSynonym(mattr, sattr);
										mre.ApplySynonymToIndexes(rule);
									}
								}
								break;

							case MetaDataFolderType.CONTACT:
							case MetaDataFolderType.CONTACT_HIDDEN:
							case MetaDataFolderType.CONTACT_JUNK:
								{
									Guid uid = System.Guid.NewGuid();
									MetaDataServices.MetaDataFolderHierarchy hierarchy =
										new MetaDataFolderHierarchy(uid.ToString(), targetNode.uniqueId, sourceNode.uniqueId);
									this.db.DeleteObject(hierarchy);
									this.db.InsertObject(hierarchy);
									mattr = this.db.GetAttrById(targetNode.uniqueId);
									sattr = this.db.GetAttrById(sourceNode.uniqueId);
									if (mattr != null && sattr != null)
									{
										MetaDataSynonymRule rule = this.ruleServer.AddSynonym(mattr, sattr);
										mre.ApplySynonymToIndexes(rule);
									}
								}
								break;

							case MetaDataFolderType.IDENTIFIER:
							case MetaDataFolderType.IDENTIFIER_HIDDEN:
							case MetaDataFolderType.FOLDERHF:
								{
									Guid uid = System.Guid.NewGuid();
									MetaDataServices.MetaDataFolder nfolder =
										new MetaDataFolder(uid.ToString(), sourceNode.Text,
											MetaDataFolderType.FOLDERHF,
											sourceNode.indexId);
									this.db.DeleteObject(nfolder);
									this.db.InsertObject(nfolder);
									uid = System.Guid.NewGuid();
									MetaDataServices.MetaDataFolderHierarchy hierarchy =
										new MetaDataFolderHierarchy(uid.ToString(), targetNode.uniqueId, nfolder.FolderId);
									this.db.DeleteObject(hierarchy);
									this.db.InsertObject(hierarchy);
									// Identifiers dropped on groupings copy attributes to common
									// indexes in the same way as identifiers dropped on projects.
									this.db.CopyAttrToCommonIndexes(sourceNode.indexId, targetNode.uniqueId, null);
								}
								break;
						}
						break;

					//--->	Check if it is an account folder
					case MetaDataFolderType.ACCOUNT:
					case MetaDataFolderType.ACCOUNT_HIDDEN:
					case MetaDataFolderType.ACCOUNT_JUNK:
						// Account targets merge other accounts and adopt contacts. They file
						// companies, e-mails, identifiers, phones and service ids into per-type
						// subfolders next to a Calendar folder, and file index items under the
						// identifier subfolder.
						switch (sourceNode.nodeType)
						{
							//--->	Combine accounts
							case MetaDataFolderType.ACCOUNT:
							case MetaDataFolderType.ACCOUNT_HIDDEN:
							case MetaDataFolderType.ACCOUNT_JUNK:
								{
									// The merge runs only after the user answers Yes. On any other
									// answer the case writes nothing and leaves the tree
									// unchanged.
									if (MessageBox.Show("Are you sure you want to merge " + sourceNode.Text + " into " + targetNode.Text,
										"Warning!", MessageBoxButtons.YesNo, MessageBoxIcon.Question) == DialogResult.Yes)
									{
										// The source's Contacts subfolder is looked up by name.
										// Contacts are re-linked only when both the source and the
										// target have one, and a missing target Contacts folder is
										// not created by this branch.
										MetaDataServices.MetaDataFolder rsourceNodeMetafolder = this.db.GetSubFolderByName(sourceNode.uniqueId, "Contacts");

										AddDraggedSubFolders(sourceNode.uniqueId, targetNode);

										//--->	Add Contacts
										if (rsourceNodeMetafolder != null)
										{
											MetaDataFolder tContactMetafolder = this.db.GetSubFolderByName(targetNode.uniqueId, "Contacts");
											if (tContactMetafolder != null)
											{
												// Each contact subfolder of the source gets a new
												// link under the target's Contacts folder, each with
												// its own Guid.
												ArrayList contacts = this.db.GetSubFolders(rsourceNodeMetafolder.FolderId);
												foreach (MetaDataFolder folder in contacts)
												{
													Guid uid = System.Guid.NewGuid();
													MetaDataFolderHierarchy hierarchy = new MetaDataFolderHierarchy(uid.ToString(),
														tContactMetafolder.FolderId, folder.FolderId);
													this.db.DeleteObject(hierarchy);
													this.db.InsertObject(hierarchy);
												}
											}
										}

										//--->	Merge the attributes
										mattr = this.db.GetAttrById(targetNode.uniqueId);
										sattr = this.db.GetAttrById(sourceNode.uniqueId);

										// AddMergeRule takes the target attribute first and the
										// source second. The rule is applied through the enforcer
										// only when both attributes exist; the node is removed
										// from the tree in either case.
										if (mattr != null && sattr != null)
										{
											MetaDataMergeRule rule = this.ruleServer.AddMergeRule(mattr, sattr);
											mre.ApplyMergeRule(rule);
										}

										//--->	Remove the source folder

										foreach (System.Windows.Forms.TreeNode node in sourceNode.Nodes)
										{
											// GetType().Equals matches only the exact ExplorerNode
											// type, so derived node types are skipped. The break
											// stops the loop after the first removal, so
											// sourceNode.Nodes is not enumerated further once it
											// has changed.
											if (node.GetType().Equals(typeof(ExplorerNode)))
											{
												ExplorerNode explorerNode = (ExplorerNode)node;
												if (explorerNode.uniqueId != null && explorerNode.uniqueId.Equals(sourceNode.uniqueId))
												{
													explorerNode.Remove();
													break;
												}
											}
										}

										// Only the tree changes here. Unlike the moves, no view
										// handler is told about the merged account.
										sourceNode.Remove();
									}
								}
								break;

							//--->	Add the contact to the account
							case MetaDataFolderType.CONTACT:
							case MetaDataFolderType.CONTACT_HIDDEN:
							case MetaDataFolderType.CONTACT_JUNK:
								{
									Guid uid;
									// If the account has no Contacts subfolder, one is made with
									// type ROOT and the account's indexId and linked under the
									// account. Unlike most creations in this method, no
									// DeleteObject call comes before these inserts.
									MetaDataServices.MetaDataFolder contactsFolder = this.db.GetSubFolderByName(targetNode.uniqueId, "Contacts");
									if (contactsFolder == null)
									{
										uid = System.Guid.NewGuid();
										contactsFolder = new MetaDataFolder(uid.ToString(),
											"Contacts",
											MetaDataFolderType.ROOT,
											targetNode.indexId);
										this.db.InsertObject(contactsFolder);
										uid = System.Guid.NewGuid();
										MetaDataServices.MetaDataFolderHierarchy hierarchy =
											new MetaDataFolderHierarchy(uid.ToString(), targetNode.uniqueId, contactsFolder.FolderId);
										this.db.InsertObject(hierarchy);
									}

									// Each subfolder of the contact, except one named Companies,
									// gets a folder with the same name and type under the account
									// when the account lacks one. Only the folder record and its
									// link are inserted; the new folder takes the account's
									// indexId, not the contact's.
									ArrayList subFolders = this.db.GetSubFolders(sourceNode.uniqueId);
									foreach (MetaDataFolder folder in subFolders)
									{
										if (!folder.FolderName.Equals("Companies"))
										{
											MetaDataServices.MetaDataFolder tfolder = this.db.GetSubFolderByName(targetNode.uniqueId, folder.FolderName);
											if (tfolder == null)
											{
												uid = System.Guid.NewGuid();
												tfolder = new MetaDataFolder(uid.ToString(),
													folder.FolderName,
													folder.FolderType,
													targetNode.indexId);
												this.db.InsertObject(tfolder);
												uid = System.Guid.NewGuid();
												MetaDataServices.MetaDataFolderHierarchy hierarchy =
													new MetaDataFolderHierarchy(uid.ToString(), targetNode.uniqueId, tfolder.FolderId);
												this.db.InsertObject(hierarchy);
											}
										}
									}

									// The contact is then linked under the Contacts folder, and
									// its attributes are copied to the account's indexes through
									// CopyAttrToIndexes.
									uid = System.Guid.NewGuid();
									MetaDataServices.MetaDataFolderHierarchy shierarchy =
										new MetaDataFolderHierarchy(uid.ToString(), contactsFolder.FolderId, sourceNode.uniqueId);
									this.db.DeleteObject(shierarchy);
									this.db.InsertObject(shierarchy);
									this.db.CopyAttrToIndexes(sourceNode.uniqueId, targetNode.uniqueId);
								}
								break;

							case MetaDataFolderType.EMAIL:
							case MetaDataFolderType.EMAIL_HIDDEN:
							case MetaDataFolderType.EMAIL_JUNK:
								// These labels only set the subfolder name and type and then jump
								// to the COMPANY section. C# does not let a non-empty section fall
								// through, so goto case lets them share that body. An EMAIL source
								// ends up under the EMAIL display-name folder with type EMAILADDR.
								displayname = MetaDataAttr.GetAttrTypeDisplayName(MetaDataAttr.AttrTypes.EMAIL);
								foldertype = MetaDataFolderType.EMAILADDR;
								goto case MetaDataFolderType.COMPANY;

							case MetaDataFolderType.IDENTIFIER:
							case MetaDataFolderType.IDENTIFIER_HIDDEN:
							case MetaDataFolderType.FOLDERHF:
								// Identifiers and FOLDERHF nodes are filed under the IDENTIFIER
								// display-name folder with type IDENTIFIERS.
								displayname = MetaDataAttr.GetAttrTypeDisplayName(MetaDataAttr.AttrTypes.IDENTIFIER);
								foldertype = MetaDataFolderType.IDENTIFIERS;
								goto case MetaDataFolderType.COMPANY;

							case MetaDataFolderType.PHONE:
							case MetaDataFolderType.PHONE_HIDDEN:
							case MetaDataFolderType.PHONE_JUNK:
								displayname = MetaDataAttr.GetAttrTypeDisplayName(MetaDataAttr.AttrTypes.PHONE);
								foldertype = MetaDataFolderType.PHONES;
								goto case MetaDataFolderType.COMPANY;

							case MetaDataFolderType.SERVICEID:
							case MetaDataFolderType.SERVICEID_HIDDEN:
							case MetaDataFolderType.SERVICEID_JUNK:
								displayname = MetaDataAttr.GetAttrTypeDisplayName(MetaDataAttr.AttrTypes.SERVICEID);
								foldertype = MetaDataFolderType.SERVICEIDS;
								goto case MetaDataFolderType.COMPANY;

							case MetaDataFolderType.COMPANY:
							case MetaDataFolderType.COMPANY_HIDDEN:
							case MetaDataFolderType.COMPANY_JUNK:
								{
									// displayname is null here only when the drop started at a
									// COMPANY label, because every other way into this section
									// sets it first. The company display name and type COMPANIES
									// are used in that case.
									if (displayname == null)
									{
										displayname = MetaDataAttr.GetAttrTypeDisplayName(MetaDataAttr.AttrTypes.COMPANY);
										foldertype = MetaDataFolderType.COMPANIES;
									}
									// The type subfolder is looked up by its display name under
									// the account. It is created and linked only when missing, so
									// repeated drops of the same kind reuse one folder.
									MetaDataServices.MetaDataFolder nfolder = this.db.GetSubFolderByName(targetNode.uniqueId, displayname);
									if (nfolder == null)
									{
										Guid uid = System.Guid.NewGuid();
										nfolder = new MetaDataFolder(uid.ToString(),
											displayname,
											foldertype,
											targetNode.indexId);
										//--->	Delete the object first to prevent duplicate
										this.db.DeleteObject(nfolder);
										this.db.InsertObject(nfolder);
										uid = System.Guid.NewGuid();
										MetaDataServices.MetaDataFolderHierarchy hierarchy =
											new MetaDataFolderHierarchy(uid.ToString(), targetNode.uniqueId, nfolder.FolderId);
										this.db.DeleteObject(hierarchy);
										this.db.InsertObject(hierarchy);
									}

									// After the type folder, the account gets a Calendar subfolder
									// of type CALENDAR if it has none. displayname and foldertype
									// are reused for it and are not read again in this call.
									displayname = "Calendar";
									foldertype = MetaDataFolderType.CALENDAR;
									nfolder = this.db.GetSubFolderByName(targetNode.uniqueId, displayname);
									if (nfolder == null)
									{
										Guid uid = System.Guid.NewGuid();
										nfolder = new MetaDataFolder(uid.ToString(),
											displayname,
											foldertype,
											targetNode.indexId);
										//--->	Delete the object first to prevent duplicate
										this.db.DeleteObject(nfolder);
										this.db.InsertObject(nfolder);
										uid = System.Guid.NewGuid();
										MetaDataServices.MetaDataFolderHierarchy hierarchy =
											new MetaDataFolderHierarchy(uid.ToString(), targetNode.uniqueId, nfolder.FolderId);
										this.db.DeleteObject(hierarchy);
										this.db.InsertObject(hierarchy);
									}

									mattr = this.db.GetAttrById(targetNode.uniqueId);
									sattr = this.db.GetAttrById(sourceNode.uniqueId);
									// The source's attributes are copied to the account's indexes.
									// For an account target no synonym or merge rule is built from
									// these drops.
									this.db.CopyAttrToIndexes(sourceNode.uniqueId, targetNode.uniqueId);
								}
								break;

							case MetaDataFolderType.INDEXEMAIL:
							case MetaDataFolderType.INDEXEMAIL_ATTACH:
							case MetaDataFolderType.INDEXPHONE:
							case MetaDataFolderType.INDEXSERVICEID:
							case MetaDataFolderType.INDEXHF:
							case MetaDataFolderType.INDEXCUSTOM:
							case MetaDataFolderType.INDEXRSS:
							case MetaDataFolderType.INDEXACT:
							case MetaDataFolderType.INDEXWEB:
								{
									Guid uid;
									MetaDataServices.MetaDataFolder cntrNode = null;
									// Index items of every kind go under the account's identifier
									// subfolder, which is created with type IDENTIFIERS on first
									// use.
									displayname = MetaDataAttr.GetAttrTypeDisplayName(MetaDataAttr.AttrTypes.IDENTIFIER);
									foldertype = MetaDataFolderType.IDENTIFIERS;
									cntrNode = this.db.GetSubFolderByName(targetNode.uniqueId, displayname);
									if (cntrNode == null)
									{
										uid = System.Guid.NewGuid();
										cntrNode = new MetaDataFolder(uid.ToString(),
											displayname,
											foldertype,
											targetNode.indexId);
										//--->	Delete the object first to prevent duplicate
										this.db.DeleteObject(cntrNode);
										this.db.InsertObject(cntrNode);
										uid = System.Guid.NewGuid();
										MetaDataServices.MetaDataFolderHierarchy hierarchy =
											new MetaDataFolderHierarchy(uid.ToString(), targetNode.uniqueId, cntrNode.FolderId);
										this.db.DeleteObject(hierarchy);
										this.db.InsertObject(hierarchy);
									}
									uid = System.Guid.NewGuid();

									// cntrNode is either the folder that was found or the one just
									// created, so FolderId is read without a null test. The link
									// runs from that subfolder to the dropped index item.
									MetaDataServices.MetaDataFolderHierarchy shierarchy =
										new MetaDataFolderHierarchy(uid.ToString(), cntrNode.FolderId, sourceNode.uniqueId);
									this.db.DeleteObject(shierarchy);
									this.db.InsertObject(shierarchy);
								}
								break;
						}
						break;

					//--->	Check if it is a contact folder
					case MetaDataFolderType.CONTACT:
					case MetaDataFolderType.CONTACT_HIDDEN:
					case MetaDataFolderType.CONTACT_JUNK:
						// Contact targets file index items under an identifier subfolder and merge
						// other contacts. An e-mail-like contact becomes an e-mail attribute, and
						// the other attribute sources go into per-type subfolders.
						switch (sourceNode.nodeType)
						{
							case MetaDataFolderType.INDEXEMAIL:
							case MetaDataFolderType.INDEXEMAIL_ATTACH:
							case MetaDataFolderType.INDEXPHONE:
							case MetaDataFolderType.INDEXSERVICEID:
							case MetaDataFolderType.INDEXHF:
							case MetaDataFolderType.INDEXCUSTOM:
							case MetaDataFolderType.INDEXRSS:
							case MetaDataFolderType.INDEXACT:
							case MetaDataFolderType.INDEXWEB:
								{
									Guid uid;
									MetaDataServices.MetaDataFolder cntrNode = null;
									displayname = MetaDataAttr.GetAttrTypeDisplayName(MetaDataAttr.AttrTypes.IDENTIFIER);
									foldertype = MetaDataFolderType.IDENTIFIERS;
									cntrNode = this.db.GetSubFolderByName(targetNode.uniqueId, displayname);
									if (cntrNode == null)
									{
										uid = System.Guid.NewGuid();
										cntrNode = new MetaDataFolder(uid.ToString(),
											displayname,
											foldertype,
											targetNode.indexId);
										//--->	Delete the object first to prevent duplicate
										this.db.DeleteObject(cntrNode);
										this.db.InsertObject(cntrNode);
										uid = System.Guid.NewGuid();
										MetaDataServices.MetaDataFolderHierarchy hierarchy =
											new MetaDataFolderHierarchy(uid.ToString(), targetNode.uniqueId, cntrNode.FolderId);
										this.db.DeleteObject(hierarchy);
										this.db.InsertObject(hierarchy);
									}
									uid = System.Guid.NewGuid();

									MetaDataServices.MetaDataFolderHierarchy shierarchy =
										new MetaDataFolderHierarchy(uid.ToString(), cntrNode.FolderId, sourceNode.uniqueId);
									this.db.DeleteObject(shierarchy);
									this.db.InsertObject(shierarchy);
									// After the link, the target's currentState is set back to
									// NONE, as it is after each change made to a contact target.
									targetNode.currentState = ExplorerNode.NodeState.NONE;
								}
								break;

							//--->	Combine contacts
							case MetaDataFolderType.CONTACT:
							case MetaDataFolderType.CONTACT_HIDDEN:
							case MetaDataFolderType.CONTACT_JUNK:
								{
									// An answer other than Yes breaks out of the inner switch, so
									// the drop has no effect.
									if (MessageBox.Show("Are you sure you want to merge " + sourceNode.Text + " into " + targetNode.Text,
										"Warning!", MessageBoxButtons.YesNo, MessageBoxIcon.Question) != DialogResult.Yes)
									{
										break;
									}

									//--->	An e-mail address becomes an address of the target contact
									if (sourceNode.Text.IndexOf("@") > 0)
									{
										// Reached when IndexOf finds @ after at least one
										// character, so text that starts with @ takes the normal
										// merge path. emailAttr is not checked for null; a source
										// without an attribute raises an exception, which the
										// catch reports and rethrows.
										MetaDataServices.MetaDataAttr emailAttr = this.db.GetAttrById(sourceNode.uniqueId);
										emailAttr.AttrType = MetaDataAttr.AttrTypes.EMAIL;
										this.db.UpdateObject(emailAttr);
										this.db.DeleteFolder(sourceNode.uniqueId, true);
										sourceNode.Remove();
										targetNode.currentState = ExplorerNode.NodeState.NONE;
										// The source's attribute has been retyped to EMAIL, its
										// folder deleted and its node removed. The goto then jumps
										// within this inner switch to files the item under the
										// target's EMAIL subfolder and copy its attributes to the
										// target.
										goto case MetaDataFolderType.EMAIL;
									}

									// A plain contact merge carries the sub-folders across, then
									// merges the attributes when both exist, as for accounts.
									// Unlike accounts, there is no Contacts re-linking step.
									AddDraggedSubFolders(sourceNode.uniqueId, targetNode);

									//--->	Merge the attributes
									mattr = this.db.GetAttrById(targetNode.uniqueId);
									sattr = this.db.GetAttrById(sourceNode.uniqueId);
									if (mattr != null && sattr != null)
									{
										MetaDataMergeRule rule = this.ruleServer.AddMergeRule(mattr, sattr);
										mre.ApplyMergeRule(rule);
									}

									//--->	Remove the source folder
									foreach (System.Windows.Forms.TreeNode node in sourceNode.Nodes)
									{
										// The same exact-type test and single removal as in the
										// account merge: only the first matching child is removed
										// before the contact itself.
										if (node.GetType().Equals(typeof(ExplorerNode)))
										{
											ExplorerNode explorerNode = (ExplorerNode)node;
											if (explorerNode.uniqueId != null && explorerNode.uniqueId.Equals(sourceNode.uniqueId))
											{
												explorerNode.Remove();
												break;
											}
										}
									}

									sourceNode.Remove();
									// Resetting the state comes last, after the source node has
									// left the tree.
									targetNode.currentState = ExplorerNode.NodeState.NONE;
								}
								break;

							case MetaDataFolderType.EMAIL:
							case MetaDataFolderType.EMAIL_HIDDEN:
							case MetaDataFolderType.EMAIL_JUNK:
								// As for accounts, these labels set the name and type of the
								// subfolder and jump to the shared COMPANY section below.
								displayname = MetaDataAttr.GetAttrTypeDisplayName(MetaDataAttr.AttrTypes.EMAIL);
								foldertype = MetaDataFolderType.EMAILADDR;
								goto case MetaDataFolderType.COMPANY;

							case MetaDataFolderType.IDENTIFIER:
							case MetaDataFolderType.IDENTIFIER_HIDDEN:
							case MetaDataFolderType.FOLDERHF:
								displayname = MetaDataAttr.GetAttrTypeDisplayName(MetaDataAttr.AttrTypes.IDENTIFIER);
								foldertype = MetaDataFolderType.IDENTIFIERS;
								goto case MetaDataFolderType.COMPANY;

							case MetaDataFolderType.PHONE:
							case MetaDataFolderType.PHONE_HIDDEN:
							case MetaDataFolderType.PHONE_JUNK:
								displayname = MetaDataAttr.GetAttrTypeDisplayName(MetaDataAttr.AttrTypes.PHONE);
								foldertype = MetaDataFolderType.PHONES;
								goto case MetaDataFolderType.COMPANY;

							case MetaDataFolderType.SERVICEID:
							case MetaDataFolderType.SERVICEID_HIDDEN:
							case MetaDataFolderType.SERVICEID_JUNK:
								displayname = MetaDataAttr.GetAttrTypeDisplayName(MetaDataAttr.AttrTypes.SERVICEID);
								foldertype = MetaDataFolderType.SERVICEIDS;
								goto case MetaDataFolderType.COMPANY;

							case MetaDataFolderType.COMPANY:
							case MetaDataFolderType.COMPANY_HIDDEN:
							case MetaDataFolderType.COMPANY_JUNK:
								{
									// Contact targets get the per-type subfolder but, unlike
									// accounts, no Calendar folder.
									if (displayname == null)
									{
										displayname = MetaDataAttr.GetAttrTypeDisplayName(MetaDataAttr.AttrTypes.COMPANY);
										foldertype = MetaDataFolderType.COMPANIES;
									}
									MetaDataServices.MetaDataFolder nfolder = this.db.GetSubFolderByName(targetNode.uniqueId, displayname);
									if (nfolder == null)
									{
										Guid uid = System.Guid.NewGuid();
										nfolder = new MetaDataFolder(uid.ToString(),
											displayname,
											foldertype,
											targetNode.indexId);
										//--->	Delete the object first to prevent duplicate
										this.db.DeleteObject(nfolder);
										this.db.InsertObject(nfolder);
										uid = System.Guid.NewGuid();
										MetaDataServices.MetaDataFolderHierarchy hierarchy =
											new MetaDataFolderHierarchy(uid.ToString(), targetNode.uniqueId, nfolder.FolderId);
										this.db.DeleteObject(hierarchy);
										this.db.InsertObject(hierarchy);
									}
									// The source's attributes are copied to the contact's indexes
									// whether or not the subfolder was newly made, and the state
									// is then reset.
									this.db.CopyAttrToIndexes(sourceNode.uniqueId, targetNode.uniqueId);
									targetNode.currentState = ExplorerNode.NodeState.NONE;
								}
								break;
						}
						break;

					//--->	Check if it is an identifier folder
					case MetaDataFolderType.IDENTIFIER:
					case MetaDataFolderType.IDENTIFIER_HIDDEN:
					case MetaDataFolderType.FOLDERHF:
						// An identifier target accepts only another identifier-type source. Any
						// other source type leaves both nodes unchanged.
						switch (sourceNode.nodeType)
						{
							case MetaDataFolderType.IDENTIFIER:
							case MetaDataFolderType.IDENTIFIER_HIDDEN:
							case MetaDataFolderType.FOLDERHF:
								{
									mattr = this.db.GetAttrById(targetNode.uniqueId);
									sattr = this.db.GetAttrById(sourceNode.uniqueId);
									if (mattr != null && sattr != null)
									{
										MetaDataMergeRule rule = this.ruleServer.AddMergeRule(mattr, sattr);
										mre.ApplyMergeRule(rule);
									}

									// The source is taken out of the view and the tree even when
									// no merge rule was built because an attribute was missing.
									if (this.lViewHandler != null)
									{
										UpdateCallerArgs lca = new UpdateCallerArgs("REMOVETREENODEITEM", sourceNode);
										this.lViewHandler.OnUpdateCaller(lca);
									}
									else if (this.tViewHandler != null)
										this.tViewHandler.UpdateCaller(this, new TreeViewDataHandler.UpdateCallerArgs("REMOVETREENODEITEM", sourceNode));
									sourceNode.Remove();
								}
								break;
						}
						break;

					//--->	Generic case
					default:
						// Any other target type, such as the index types, takes no drop.
						break;
				}
			}
			catch (System.Exception exp)
			{
				// HandleMethodException receives a fixed message with the exception, and the same
				// exception object is then rethrown, so callers still see the failure.
				MetaDataExceptionManagement.ExceptionHandler.HandleMethodException("Error dragging and dropping tree node", exp);
				throw exp;
			}
		}

		#endregion
	}
}
