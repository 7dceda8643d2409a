/*
 * Opens a new e-mail addressed to a contact-like item, picked either as a tree node or as a
 * list-view item, and keeps the virtual-folder view settings in step with the View menu. Both
 * SendMailToContact overloads first choose the address source by item type. Grouping, project and
 * contact-list items gather addresses from their children, while company, person and e-mail
 * address items use their own EmailAddress attributes or, failing that, their own text. When more
 * than one address turns up, the SelectEmail dialog lets the user choose addresses and whether
 * they go in To, CC or BCC. The message then goes to Outlook when it is installed, otherwise to
 * Simple MAPI, and to SMTP through System.Web.Mail if MAPI throws. UpdateVirtualFoldersToDisplay
 * turns the checked View items into VirtualFolders flags, hides the Go To entries of unchecked
 * folders, saves the flags as a preference and hands them to the tree handler.
 */
using System;
using System.Collections;
using System.IO;
using System.Runtime.Serialization.Formatters.Binary;
using System.Windows.Forms;
using MetaDataServices;
using MetaDataControls;
using MetaDataExceptionManagement;


namespace MetaDataForms
{
    public partial class MetaDataExplorerMain : System.Windows.Forms.Form
    {
        #region Private Members
        /// <summary>
        /// Builds the recipient strings from the node, or from its children, and then sends through
        /// the first mail route that is available. It returns without sending when the node type is
        /// in neither case group, or when no address is found and the user answers No at the
        /// prompt. Exceptions from the lookups, the dialog or Outlook reach the outer catch, which
        /// logs them and rethrows.
        /// </summary>
        private void SendMailToContact(ExplorerNode node)
        {
            try
            {
                string to = "";
                // to starts as an empty string, while cc and bcc start as null and stay null
                // unless the user picks that recipient format. In C#, adding a string to null
                // gives just that string, so the first appended address needs no special case.
                string cc = null;
                string bcc = null;
                string subject = "";
                string body = "";
                // htmlBody is passed only on the Outlook route; the MAPI and SMTP calls take the
                // plain body.
                string htmlBody = "";
                // A null attachmentFilename means no attachment; the SMTP fallback checks for null
                // before it builds a MailAttachment.
                string attachmentFilename = null;

                // does this contact have children that are email addresses?
                switch (node.nodeType)
                {
                    // Contact-list folders and grouping or project attribute nodes take their
                    // addresses from their children, not from themselves.
                    case MetaDataFolderType.Contact:
                    case MetaDataFolderType.Recent:
                    case MetaDataFolderType.DeletedContacts:
                    case MetaDataFolderType.SentContacts:
                    case MetaDataFolderType.UnsortedContacts:
                    case MetaDataFolderType.DisplayedContacts:
                    case MetaDataFolderType.MDAttr_Grouping:
                    case MetaDataFolderType.MDAttr_Grouping_Directory:
                    case MetaDataFolderType.MDAttr_Project:
                    case MetaDataFolderType.MDAttr_Project_Directory:
                        {
                            // childEmails holds address strings ready to send. childVEmailAttr
                            // holds attribute objects whose FolderName values are appended to
                            // childEmails after the scan, so attribute addresses come after any
                            // addresses taken from text.
                            ArrayList childEmails = new ArrayList();
                            ArrayList childVEmailAttr = new ArrayList();

                            // A lone child whose text is $CHILD$ is treated as a placeholder for
                            // children that are not loaded yet. PopulateSubNodes has to run before
                            // the loop, or the loop would scan only the placeholder and not the
                            // real children.
                            if( node.Nodes.Count == 1 && node.Nodes[0].Text.Equals("$CHILD$"))
                            {
                                treeViewHandler.PopulateSubNodes(node);
                            }

                            // find child folders with filetype 101
                            for (int i = 0; i < node.Nodes.Count; i++)
                            {
                                // Each child is cast to ExplorerNode. A child of any other
                                // TreeNode type throws InvalidCastException, which the outer catch
                                // logs and rethrows.
                                ExplorerNode childNode = (ExplorerNode)node.Nodes[i];

                                // Children whose type is in neither case list are skipped and add
                                // nothing.
                                switch (childNode.nodeType)
                                {
                                    // WebMail, Proposal and MDAttr_EmailAddress children are taken
                                    // by their text alone, with no "@" check and no attribute
                                    // lookup.
                                    case MetaDataFolderType.WebMail:
                                    case MetaDataFolderType.Proposal:
                                    case MetaDataFolderType.MDAttr_EmailAddress:
                                        {
                                            childEmails.Add(childNode.Text);
                                            break;
                                        }
                                    case MetaDataFolderType.Outlook:
                                    case MetaDataFolderType.Keyword:
                                    case MetaDataFolderType.Organization:
                                    case MetaDataFolderType.Research:
                                    case MetaDataFolderType.Document:
                                    case MetaDataFolderType.WebSite:
                                    case MetaDataFolderType.Group:
                                    case MetaDataFolderType.Project:
                                    case MetaDataFolderType.Company:
                                    case MetaDataFolderType.Grouping:
                                    case MetaDataFolderType.Faq:
                                    case MetaDataFolderType.Application:
                                    case MetaDataFolderType.MDAttr_Company:
                                    case MetaDataFolderType.MDAttr_Person:
                                        {
                                            // A child's EmailAddress attributes take the place of its
                                            // text. The text is used only when the child has none
                                            // and contains "@" after its first character.
                                            ArrayList vEmailAttrs = db.GetSubAttrsByType(childNode.indexId, MetaDataAttr.AttrTypes.EmailAddress, AttrIndexRelevance.High);
                                            // Count is read with no null check, so the lookup has
                                            // to return a list, which may be empty.
                                            if (vEmailAttrs.Count > 0)
                                            {
                                                // Every returned attribute is kept, so a child with
                                                // three EmailAddress attributes adds three entries.
                                                for (int x = 0; x < vEmailAttrs.Count; x++)
                                                {
                                                    childVEmailAttr.Add(vEmailAttrs[x]);
                                                }
                                            }
                                            else
                                            {
                                                if (childNode.Text.IndexOf("@") > 0)
                                                {
                                                    childEmails.Add(childNode.Text);
                                                }
                                            }
                                            break;
                                        }
                                }
                            }

                            // The "continue?" prompt depends only on EmailAddress attributes. Children
                            // found by text alone still show it, but they are kept in the list if
                            // the user says yes.
                            if (childVEmailAttr.Count > 0)
                            {
                                // Attribute addresses are appended in lookup order, after every
                                // text-based address already in childEmails.
                                for (int counter = 0; counter < childVEmailAttr.Count; counter++)
                                {
                                    MetaDataVirtualFolder mdVEmailAttr = (MetaDataVirtualFolder)childVEmailAttr[counter];
                                    childEmails.Add(mdVEmailAttr.FolderName);
                                }
                            }
                            else
                            {
                                // Answering No ends the method before any mail call. Yes goes on,
                                // and if childEmails is also empty the message opens with no
                                // recipients.
                                if (MessageBox.Show("No email address found for this item.  Would you like to continue with a new email?", "Alert!", MessageBoxButtons.YesNo, MessageBoxIcon.Question) == DialogResult.No)
                                {
                                    return;
                                }
                            }

                            // These defaults apply when there is exactly one address or none: the
                            // list stays empty or takes the single address, and the format stays
                            // TO.
                            ArrayList emailAddressList = new ArrayList();
                            string recFormat = "TO";

                            // One address skips the dialog and goes into To. Two or more open
                            // SelectEmail. Zero leaves emailAddressList empty, so every recipient
                            // field stays unset.
                            if (childEmails.Count == 1)
                            {
                                emailAddressList = childEmails;
                            }
                            else if (childEmails.Count > 0)
                            {
                                //Show list of Email addresses to select and send to
                                SelectEmail frmEmail = new SelectEmail(childEmails, node.nodeType);
                                // ShowDialog blocks until the form closes, so the chosen list and
                                // format are read only afterwards. The DialogResult is not
                                // checked; the fields are read whichever way the form was closed.
                                frmEmail.ShowDialog();

                                // The list and format are read straight from the form's fields,
                                // and Count is read on the list next, so it must not be null.
                                emailAddressList = frmEmail.emailAddressList;
                                recFormat = frmEmail.recipientFormat;
                            }

                            if (emailAddressList.Count > 0)
                            {
                                // All chosen addresses go into one field. A recFormat other than
                                // TO, CC or BCC matches no case and leaves to empty and cc and bcc
                                // null.
                                switch (recFormat)
                                {
                                    case "TO":
                                        for (int i = 0; i < emailAddressList.Count; i++)
                                        {
                                            to = to + emailAddressList[i].ToString();
                                            if (i != emailAddressList.Count) to = to + "; ";
                                        }
                                        break;
                                    case "CC":
                                        for (int i = 0; i < emailAddressList.Count; i++)
                                        {
                                            cc = cc + emailAddressList[i].ToString();
                                            if (i != emailAddressList.Count) cc = cc + "; ";
                                        }
                                        break;
                                    case "BCC":
                                        for (int i = 0; i < emailAddressList.Count; i++)
                                        {
                                            bcc = bcc + emailAddressList[i].ToString();
                                            if (i != emailAddressList.Count) bcc = bcc + "; ";
                                        }
                                        break;
                                }
                            }
                            else
                            {
                                // With no address chosen the method still goes on to open a
                                // message; it does not return here.
                                to = "";
                            }
                            // Leaving the switch leads straight to the send step below.
                            break;
                        }
                    // This is the Project folder type; MDAttr_Project is handled by the
                    // child-scanning group above.
                    case MetaDataFolderType.Project:
                    case MetaDataFolderType.Organization:
                    case MetaDataFolderType.Company:
                    case MetaDataFolderType.Research:
                    case MetaDataFolderType.Group:
                    case MetaDataFolderType.Grouping:
                    case MetaDataFolderType.Proposal:
                    case MetaDataFolderType.Faq:
                    case MetaDataFolderType.Keyword:
                    case MetaDataFolderType.MDAttr_Company:
                    case MetaDataFolderType.MDAttr_Company_Directory:
                    case MetaDataFolderType.MDAttr_Person:
                    case MetaDataFolderType.MDAttr_Person_Directory:
                    case MetaDataFolderType.MDAttr_EmailAddress:
                        {
                            // Subject, body, HTML body and attachment keep their empty or null
                            // values on every path, so the message opens blank apart from its
                            // recipients.
                            subject = "";
                            body = "";
                            htmlBody = "";
                            attachmentFilename = null;

                            // For these node types the node's own EmailAddress attributes are the
                            // address source, and children are not scanned.
                            ArrayList vEmailAttr = db.GetSubAttrsByType(node.indexId, MetaDataAttr.AttrTypes.EmailAddress, AttrIndexRelevance.High);

                            // One attribute fills To directly with no dialog. Two or more go
                            // through SelectEmail. None falls back to the node's own text.
                            int count = vEmailAttr.Count;
                            if (count == 1)
                            {
                                MetaDataVirtualFolder mdVEmailAttr = (MetaDataVirtualFolder)vEmailAttr[0];
                                to = mdVEmailAttr.FolderName;
                            }
                            else if (count > 1)
                            {
                                // Only the FolderName strings go to the dialog, the same kind of
                                // string list that the child-scanning group passes.
                                ArrayList vAttrArray = new ArrayList(count);
                                // foreach casts each element to MetaDataVirtualFolder, so any
                                // other element type would throw InvalidCastException.
                                foreach (MetaDataVirtualFolder vAttr in vEmailAttr)
                                {
                                    vAttrArray.Add(vAttr.FolderName);
                                }

                                //Show list of Email addresses to select and send to
                                SelectEmail frmEmail = new SelectEmail(vAttrArray, node.nodeType);
                                frmEmail.ShowDialog();

                                // Unlike the child-scanning group, recFormat has no TO default
                                // here; it is taken straight from the dialog.
                                ArrayList emailAddressList = frmEmail.emailAddressList;
                                string recFormat = frmEmail.recipientFormat;

                                if (emailAddressList.Count > 0)
                                {
                                    switch (recFormat)
                                    {
                                        case "TO":
                                            for (int i = 0; i < emailAddressList.Count; i++)
                                            {
                                                to = to + emailAddressList[i].ToString();
                                                if (i != emailAddressList.Count) to = to + "; ";
                                            }
                                            break;
                                        case "CC":
                                            for (int i = 0; i < emailAddressList.Count; i++)
                                            {
                                                cc = cc + emailAddressList[i].ToString();
                                                if (i != emailAddressList.Count) cc = cc + "; ";
                                            }
                                            break;
                                        case "BCC":
                                            for (int i = 0; i < emailAddressList.Count; i++)
                                            {
                                                bcc = bcc + emailAddressList[i].ToString();
                                                if (i != emailAddressList.Count) bcc = bcc + "; ";
                                            }
                                            break;
                                    }
                                }
                                else
                                {
                                    // An empty selection leaves To empty, but the message is still
                                    // opened.
                                    to = "";
                                }
                            }
                            else
                            {
                                // When there are no attributes, the node's own text is used if it
                                // has an "@" after its first character. A text match here skips
                                // the prompt, which differs from the child-scanning group.
                                if (node.Text.IndexOf("@") > 0)
                                {
                                    to = node.Text;
                                }
                                else
                                {
                                    to = "";

                                    // The prompt appears only when there are neither attributes
                                    // nor usable text. No returns without sending; Yes opens a
                                    // message with an empty To.
                                    if (MessageBox.Show("No email address found for this item.  Would you like to continue with a new email?", "Alert!", MessageBoxButtons.YesNo, MessageBoxIcon.Question) == DialogResult.No)
                                    {
                                        return;
                                    }
                                }

                            }
                            break;
                        }

                    // Any other node type returns silently, with no message to the user.
                    default:
                        return;
                }

                // Outlook is used whenever it is installed. An Outlook failure is not retried
                // through MAPI; it goes straight to the outer catch.
                if (OutlookLibraries.OutlookUtilityLibrary.IsOutlookInstalled())
                {
                    OutlookLibraries.OutlookConnection outlookConnection = new OutlookLibraries.OutlookConnection();
                    // Open comes before SendMail, and Close follows it; the connection is used for
                    // this one message only.
                    outlookConnection.Open();
                    outlookConnection.SendMail(to, subject, body, htmlBody, attachmentFilename, cc, bcc);
                    outlookConnection.Close();
                    outlookConnection = null;
                }
                else
                {
                    try
                    {
                        // A new Simple MAPI session is requested, with this form's Handle passed
                        // as the window handle.
                        SimpleMapiLibrary.SimpleMapiConnection mapiConnection = new SimpleMapiLibrary.SimpleMapiConnection(this.Handle, (int)SimpleMapiLibrary.LogonFlags.OpenNewSession);
                        mapiConnection.Open();
                        // The ShowDialog flag is passed to SendMail, and MAPI takes no HTML body,
                        // so htmlBody is not used on this route.
                        mapiConnection.SendMail(to, subject, body, attachmentFilename, cc, bcc, (int)SimpleMapiLibrary.SendMailFlags.ShowDialog);
                        mapiConnection.Close();
                        mapiConnection = null;
                    }
                    catch (Exception eX)
                    {
                        // The MAPI failure is logged and not rethrown. The code then builds an
                        // SMTP message and sends it directly with SmtpMail.Send, without any
                        // dialog.
                        ExceptionHandler.HandleMethodException("Error opening simple mapi mail message", eX);
                        System.Web.Mail.MailMessage mailMsg = new System.Web.Mail.MailMessage();
                        // The sender comes from the MailFrom appSetting. The port is set through
                        // the CDO smtpserverport configuration field, from the SmtpServerPort
                        // appSetting.
                        mailMsg.From = System.Configuration.ConfigurationSettings.AppSettings["MailFrom"];
                        mailMsg.Fields["http://schemas.microsoft.com/cdo/configuration/smtpserverport"] = System.Configuration.ConfigurationSettings.AppSettings["SmtpServerPort"];
                        mailMsg.Subject = subject;
                        mailMsg.To = to;
                        mailMsg.Body = body;
                        if (attachmentFilename != null)
                        {
                            System.Web.Mail.MailAttachment attachment = new System.Web.Mail.MailAttachment(attachmentFilename);
                            mailMsg.Attachments.Add(attachment);
                        }
                        // An exception thrown by the SMTP send escapes this inner catch and
                        // reaches the outer one, which logs it and rethrows.
                        System.Web.Mail.SmtpMail.Send(mailMsg);
                    }
                }
            }
            catch (Exception e)
            {
                // Every failure that reaches here is logged and then rethrown to the caller.
                ExceptionHandler.HandleMethodException("Error sending mail to contact.", e);
                throw e;
            }
        }

        /// <summary>
        /// Follows the same address rules and send route as the tree overload, but it is keyed on
        /// the MetaDataListViewItem's ItemType string and reads children from the database instead
        /// of tree nodes. It returns without sending for null, for an item that is not exactly a
        /// MetaDataListViewItem, for an unlisted type, or when the user answers No at the prompt.
        /// </summary>
        private void SendMailToContact(ListViewItem lvItem)
        {
            try
            {
                string to = "";
                string cc = null;
                string bcc = null;
                string subject = "";
                string body = "";
                string htmlBody = "";
                string attachmentFilename = null;

                // GetType().Equals needs an exact type match, so subclasses of
                // MetaDataListViewItem are rejected as well as plain ListViewItems.
                if (lvItem == null || !lvItem.GetType().Equals(typeof(MetaDataListViewItem)))
                {
                    return;
                }

                // This cast cannot fail, because the exact-type check above has already passed.
                MetaDataListViewItem listViewItem = (MetaDataListViewItem)lvItem;

                // ItemType strings pick the address source: groupings and projects scan their
                // sub-folders, while companies, people and e-mail address items use their own
                // EmailAddress attributes. Any other type returns without sending.
                string itemType = listViewItem.ItemType;
                switch (itemType)
                {
                    // The _Attributes and _Directory variants of grouping and project are handled
                    // the same way as the plain type.
                    case "MDAttr_Grouping":
                    case "MDAttr_Grouping_Attributes":
                    case "MDAttr_Grouping_Directory":
                    case "MDAttr_Project":
                    case "MDAttr_Project_Attributes":
                    case "MDAttr_Project_Directory":
                        {
                            ArrayList childEmails = new ArrayList();
                            ArrayList childVEmailAttr = new ArrayList();
                            // Sub-folders are looked up by UniqueId, while the project branch and
                            // the attribute lookups below use UniqueApplicationId.
                            ArrayList subFolders = db.GetSubFolders(listViewItem.UniqueId);

                            // A project's children are its attributes, as its tree node shows
                            // them; groupings keep their sub-folders.
                            if (itemType.StartsWith("MDAttr_Project"))
                            {
                                // For projects, the sub-folder list is replaced by one
                                // MetaDataFolder per attribute, so the loop below can treat
                                // attributes and folders alike through FolderType, FolderName and
                                // IndexId.
                                subFolders = new ArrayList();
                                // foreach casts each attribute to MetaDataVirtualFolder, so any
                                // other element type would throw.
                                foreach (MetaDataVirtualFolder attr in db.GetSubAttrs(listViewItem.UniqueApplicationId))
                                {
                                    subFolders.Add(new MetaDataFolder(attr.AttrId, attr.FolderName, attr.FolderType, attr.IndexId));
                                }
                            }

                            // A null result from GetSubFolders ends the method silently. A project
                            // never reaches this check with null, because its list is built fresh
                            // above.
                            if (subFolders == null)
                            {
                                return;
                            }

                            // find child folders with filetype 101
                            for (int i = 0; i < subFolders.Count; i++)
                            {
                                // This loop follows the same rules as the tree overload. WebMail
                                // and Proposal folders count by name, and the other listed types
                                // give their EmailAddress attributes, or their name if it has an "@"
                                // after its first character.
                                MetaDataFolder mFolder = (MetaDataFolder)subFolders[i];

                                switch (mFolder.FolderType)
                                {
                                    case MetaDataFolderType.WebMail:
                                    case MetaDataFolderType.Proposal:
                                    case MetaDataFolderType.MDAttr_EmailAddress:
                                        {
                                            childEmails.Add(mFolder.FolderName);
                                            break;
                                        }
                                    case MetaDataFolderType.Outlook:
                                    case MetaDataFolderType.Keyword:
                                    case MetaDataFolderType.Organization:
                                    case MetaDataFolderType.Research:
                                    case MetaDataFolderType.Document:
                                    case MetaDataFolderType.WebSite:
                                    case MetaDataFolderType.Group:
                                    case MetaDataFolderType.Project:
                                    case MetaDataFolderType.Company:
                                    case MetaDataFolderType.Grouping:
                                    case MetaDataFolderType.Faq:
                                    case MetaDataFolderType.Application:
                                    case MetaDataFolderType.MDAttr_Company:
                                    case MetaDataFolderType.MDAttr_Person:
                                        {
                                            // Attributes are looked up by the folder's IndexId.
                                            // For wrapped project attributes, that is the
                                            // attribute's own IndexId.
                                            ArrayList vEmailAttrs = db.GetSubAttrsByType(mFolder.IndexId, MetaDataAttr.AttrTypes.EmailAddress, AttrIndexRelevance.High);
                                            if (vEmailAttrs.Count > 0)
                                            {
                                                for (int x = 0; x < vEmailAttrs.Count; x++)
                                                {
                                                    childVEmailAttr.Add(vEmailAttrs[x]);
                                                }
                                            }
                                            else
                                            {
                                                if (mFolder.FolderName.IndexOf("@") > 0)
                                                {
                                                    childEmails.Add(mFolder.FolderName);
                                                }
                                            }
                                            break;
                                        }
                                }
                            }

                            // The prompt depends only on EmailAddress attributes, as in the tree
                            // overload.
                            if (childVEmailAttr.Count > 0)
                            {
                                for (int counter = 0; counter < childVEmailAttr.Count; counter++)
                                {

                                    MetaDataVirtualFolder mdVEmailAttr = (MetaDataVirtualFolder)childVEmailAttr[counter];
                                    childEmails.Add(mdVEmailAttr.FolderName);
                                }
                            }
                            else
                            {
                                // No returns without sending. Yes opens the message with whatever
                                // text-based addresses were found, which may be none.
                                if (MessageBox.Show("No email address found for this item.  Would you like to continue with a new email?", "Alert!", MessageBoxButtons.YesNo, MessageBoxIcon.Question) == DialogResult.No)
                                {
                                    return;
                                }
                            }

                            ArrayList emailAddressList = new ArrayList();
                            string recFormat = "TO";

                            // One address goes into To with no dialog. Two or more open
                            // SelectEmail, which here receives the ItemType string instead of a
                            // folder type.
                            if (childEmails.Count == 1)
                            {
                                emailAddressList = childEmails;
                            }
                            else if (childEmails.Count > 0)
                            {
                                //Show list of Email addresses to select and send to
                                SelectEmail frmEmail = new SelectEmail(childEmails, listViewItem.ItemType);
                                frmEmail.ShowDialog();

                                emailAddressList = frmEmail.emailAddressList;
                                recFormat = frmEmail.recipientFormat;
                            }

                            // A recFormat other than TO, CC or BCC matches no case, so nothing is
                            // filled in.
                            if (emailAddressList.Count > 0)
                            {
                                switch (recFormat)
                                {
                                    case "TO":
                                        for (int i = 0; i < emailAddressList.Count; i++)
                                        {
                                            to = to + emailAddressList[i].ToString();
                                            if (i != emailAddressList.Count) to = to + "; ";
                                        }
                                        break;
                                    case "CC":
                                        for (int i = 0; i < emailAddressList.Count; i++)
                                        {
                                            cc = cc + emailAddressList[i].ToString();
                                            if (i != emailAddressList.Count) cc = cc + "; ";
                                        }
                                        break;
                                    case "BCC":
                                        for (int i = 0; i < emailAddressList.Count; i++)
                                        {
                                            bcc = bcc + emailAddressList[i].ToString();
                                            if (i != emailAddressList.Count) bcc = bcc + "; ";
                                        }
                                        break;
                                }
                            }
                            else
                            {
                                // An empty selection still opens a message, with an empty To.
                                to = "";
                            }
                            break;
                        }
                    // Company, person and e-mail address items, with their _Attributes and
                    // _Directory variants, use their own EmailAddress attributes.
                    case "MDAttr_Company":
                    case "MDAttr_Company_Attributes":
                    case "MDAttr_Company_Directory":
                    case "MDAttr_Person":
                    case "MDAttr_Person_Attributes":
                    case "MDAttr_Person_Directory":
                    case "MDAttr_EmailAddress":
                    case "MDAttr_EmailAddress_Attributes":
                    case "MDAttr_EmailAddress_Directory":
                        {
                            subject = "";
                            body = "";
                            htmlBody = "";
                            attachmentFilename = null;

                            // Attributes are looked up by UniqueApplicationId, not by the UniqueId
                            // used for sub-folders.
                            ArrayList vEmailAttr = db.GetSubAttrsByType(listViewItem.UniqueApplicationId, MetaDataAttr.AttrTypes.EmailAddress, AttrIndexRelevance.High);

                            int count = vEmailAttr.Count;
                            // One attribute fills To directly; two or more go through SelectEmail;
                            // none falls back to the item's text.
                            if (count == 1)
                            {
                                MetaDataVirtualFolder mdVEmailAttr = (MetaDataVirtualFolder)vEmailAttr[0];
                                to = mdVEmailAttr.FolderName;
                            }
                            else if (count > 1)
                            {
                                ArrayList vAttrArray = new ArrayList(count);
                                foreach (MetaDataVirtualFolder vAttr in vEmailAttr)
                                {
                                    vAttrArray.Add(vAttr.FolderName);
                                }

                                //Show list of Email addresses to select and send to
                                SelectEmail frmEmail = new SelectEmail(vAttrArray, listViewItem.ItemType);
                                frmEmail.ShowDialog();

                                ArrayList emailAddressList = frmEmail.emailAddressList;
                                string recFormat = frmEmail.recipientFormat;

                                if (emailAddressList.Count > 0)
                                {
                                    switch (recFormat)
                                    {
                                        case "TO":
                                            for (int i = 0; i < emailAddressList.Count; i++)
                                            {
                                                to = to + emailAddressList[i].ToString();
                                                if (i != emailAddressList.Count) to = to + "; ";
                                            }
                                            break;
                                        case "CC":
                                            for (int i = 0; i < emailAddressList.Count; i++)
                                            {
                                                cc = cc + emailAddressList[i].ToString();
                                                if (i != emailAddressList.Count) cc = cc + "; ";
                                            }
                                            break;
                                        case "BCC":
                                            for (int i = 0; i < emailAddressList.Count; i++)
                                            {
                                                bcc = bcc + emailAddressList[i].ToString();
                                                if (i != emailAddressList.Count) bcc = bcc + "; ";
                                            }
                                            break;
                                    }
                                }
                                else
                                {
                                    to = "";
                                }
                            }
                            else
                            {
                                // The fallback is the list item's displayed Text, accepted only
                                // when it has an "@" after its first character.
                                if (listViewItem.Text.IndexOf("@") > 0)
                                {
                                    to = listViewItem.Text;
                                }
                                else
                                {
                                    to = "";

                                    // The prompt appears only when there are neither attributes
                                    // nor usable text; No returns without sending.
                                    if (MessageBox.Show("No email address found for this item.  Would you like to continue with a new email?", "Alert!", MessageBoxButtons.YesNo, MessageBoxIcon.Question) == DialogResult.No)
                                    {
                                        return;
                                    }
                                }

                            }
                            break;
                        }
                    // Any other ItemType returns silently.
                    default:
                        return;

                }

                // Outlook is preferred when installed; its failures go to the outer catch with no
                // MAPI retry.
                if (OutlookLibraries.OutlookUtilityLibrary.IsOutlookInstalled() == true)
                {
                    OutlookLibraries.OutlookConnection outlookConnection = new OutlookLibraries.OutlookConnection();
                    outlookConnection.Open();
                    outlookConnection.SendMail(to, subject, body, htmlBody, attachmentFilename, cc, bcc);
                    outlookConnection.Close();
                    outlookConnection = null;
                }
                else
                {
                    // Only this MAPI attempt has a fallback; if it throws, the message is sent by
                    // SMTP instead.
                    try
                    {
                        SimpleMapiLibrary.SimpleMapiConnection mapiConnection = new SimpleMapiLibrary.SimpleMapiConnection(this.Handle, (int)SimpleMapiLibrary.LogonFlags.OpenNewSession);
                        mapiConnection.Open();
                        mapiConnection.SendMail(to, subject, body, attachmentFilename, cc, bcc, (int)SimpleMapiLibrary.SendMailFlags.ShowDialog);
                        mapiConnection.Close();
                        mapiConnection = null;
                    }
                    catch (Exception eX)
                    {
                        // The MAPI error is logged and not rethrown, and the SMTP message below is
                        // sent directly with no dialog.
                        ExceptionHandler.HandleMethodException("Error opening simple mapi mail message", eX);
                        System.Web.Mail.MailMessage mailMsg = new System.Web.Mail.MailMessage();
                        mailMsg.From = System.Configuration.ConfigurationSettings.AppSettings["MailFrom"];
                        mailMsg.Fields["http://schemas.microsoft.com/cdo/configuration/smtpserverport"] = System.Configuration.ConfigurationSettings.AppSettings["SmtpServerPort"];
                        mailMsg.Subject = subject;
                        mailMsg.To = to;
                        mailMsg.Body = body;
                        if (attachmentFilename != null)
                        {
                            System.Web.Mail.MailAttachment attachment = new System.Web.Mail.MailAttachment(attachmentFilename);
                            mailMsg.Attachments.Add(attachment);
                        }
                        // An SMTP send error propagates to the outer catch, which logs it and
                        // rethrows.
                        System.Web.Mail.SmtpMail.Send(mailMsg);
                    }
                }
            }
            catch (Exception e)
            {
                // Failures are logged and rethrown to the caller.
                ExceptionHandler.HandleMethodException("Error sending mail to contact.", e);
                throw e;
            }

        }
        /// <summary>
        /// Rebuilds the VirtualFolders flags from scratch on each call, so unchecking a View item
        /// removes its flag. For each folder that has a Go To context entry, the entry is shown
        /// when the folder is checked and hidden when it is not. If the Go To toolbar button
        /// currently targets a hidden entry, detected by its text starting with that entry's text,
        /// the button is reset to its Today text, tooltip and image.
        /// </summary>
        private void UpdateVirtualFoldersToDisplay()
        {
            try
            {
                // Starting from None and OR-ing in each checked folder gives, for example,
                // Calendar | Contacts when only those two are checked.
                VirtualFolders folderSettings = VirtualFolders.None;

                // The Applications check mark controls the Go To Types entry.
                if (menuItemVApplications.Checked)
                {
                    folderSettings |= VirtualFolders.Applications;
                    menuItemContextGoToTypes.Visible = true;
                }
                else
                {
                    menuItemContextGoToTypes.Visible = false;

                    // StartsWith lets a button text with extra trailing characters still match the
                    // entry's text.
                    if (tbGoTo.Text.StartsWith(menuItemContextGoToTypes.Text))
                    {
                        //Reset
                        tbGoTo.ImageIndex = 31;
                        // The reset sets the same image index, tooltip and text in every folder's
                        // branch below.
                        tbGoTo.ToolTipText = "Go To Today Directory";

                        // Major > 4 and Minor > 0 must both hold. Version 5.1 gets the dotted
                        // text, while 5.0 and 6.0 get the plain text because their Minor is 0.
                        if (Environment.OSVersion.Version.Major > 4 && Environment.OSVersion.Version.Minor > 0)
                        {
                            tbGoTo.Text = "Go To Today....";
                        }
                        else
                        {
                            tbGoTo.Text = "Go To Today";
                        }
                    }
                }

                // Calendar controls the Go To Today entry. Hiding it resets the button to its
                // Today text, the same state every other folder resets to.
                if (menuItemVCalendar.Checked)
                {
                    folderSettings |= VirtualFolders.Calendar;
                    menuItemContextGoToToday.Visible = true;
                }
                else
                {
                    menuItemContextGoToToday.Visible = false;

                    // This check uses the Go To Today entry's text and runs only when Calendar is
                    // unchecked.
                    if (tbGoTo.Text.StartsWith(menuItemContextGoToToday.Text))
                    {
                        //Reset (goto Today)
                        tbGoTo.ImageIndex = 31;
                        tbGoTo.ToolTipText = "Go To Today Directory";

                        if (Environment.OSVersion.Version.Major > 4 && Environment.OSVersion.Version.Minor > 0)
                        {
                            tbGoTo.Text = "Go To Today....";
                        }
                        else
                        {
                            tbGoTo.Text = "Go To Today";
                        }
                    }
                }
                // Companies follows the same show, hide and reset rule as the folders above.
                if (menuItemVCompanies.Checked)
                {
                    folderSettings |= VirtualFolders.Companies;
                    menuItemContextGoToCompanies.Visible = true;
                }
                else
                {
                    menuItemContextGoToCompanies.Visible = false;

                    if (tbGoTo.Text.StartsWith(menuItemContextGoToCompanies.Text))
                    {
                        //Reset (goto Today)
                        tbGoTo.ImageIndex = 31;
                        tbGoTo.ToolTipText = "Go To Today Directory";

                        if (Environment.OSVersion.Version.Major > 4 && Environment.OSVersion.Version.Minor > 0)
                        {
                            tbGoTo.Text = "Go To Today....";
                        }
                        else
                        {
                            tbGoTo.Text = "Go To Today";
                        }
                    }

                }
                // Email adds its flag but has no Go To entry and no button reset.
                if (menuItemVEmail.Checked)
                {
                    folderSettings |= VirtualFolders.Email;
                }
                // Contacts controls the Go To Contacts entry, and hiding it can reset the toolbar
                // button.
                if (menuItemVContacts.Checked)
                {
                    folderSettings |= VirtualFolders.Contacts;
                    menuItemContextGoToContacts.Visible = true;
                }
                else
                {
                    menuItemContextGoToContacts.Visible = false;

                    if (tbGoTo.Text.StartsWith(menuItemContextGoToContacts.Text))
                    {
                        //Reset
                        tbGoTo.ImageIndex = 31;
                        tbGoTo.ToolTipText = "Go To Today Directory";

                        if (Environment.OSVersion.Version.Major > 4 && Environment.OSVersion.Version.Minor > 0)
                        {
                            tbGoTo.Text = "Go To Today....";
                        }
                        else
                        {
                            tbGoTo.Text = "Go To Today";
                        }
                    }
                }
                // Keywords, like Email, adds a flag only, with no menu or button changes.
                if (menuItemVKeywords.Checked)
                {
                    folderSettings |= VirtualFolders.Keywords;
                }
                // Websites controls the Go To Web entry.
                if (menuItemVWebsites.Checked)
                {
                    folderSettings |= VirtualFolders.Websites;
                    menuItemContextGoToWeb.Visible = true;
                }
                else
                {
                    menuItemContextGoToWeb.Visible = false;

                    if (tbGoTo.Text.StartsWith(menuItemContextGoToWeb.Text))
                    {
                        //Reset
                        tbGoTo.ImageIndex = 31;
                        tbGoTo.ToolTipText = "Go To Today Directory";

                        if (Environment.OSVersion.Version.Major > 4 && Environment.OSVersion.Version.Minor > 0)
                        {
                            tbGoTo.Text = "Go To Today....";
                        }
                        else
                        {
                            tbGoTo.Text = "Go To Today";
                        }
                    }
                }
                // Folders controls the Go To Scan entry.
                if (menuItemVFolders.Checked)
                {
                    folderSettings |= VirtualFolders.Folders;
                    menuItemContextGoToScan.Visible = true;
                }
                else
                {
                    menuItemContextGoToScan.Visible = false;

                    if (tbGoTo.Text.StartsWith(menuItemContextGoToScan.Text))
                    {
                        //Reset
                        tbGoTo.ImageIndex = 31;
                        tbGoTo.ToolTipText = "Go To Today Directory";

                        if (Environment.OSVersion.Version.Major > 4 && Environment.OSVersion.Version.Minor > 0)
                        {
                            tbGoTo.Text = "Go To Today....";
                        }
                        else
                        {
                            tbGoTo.Text = "Go To Today";
                        }
                    }
                }

                // The Groupings check mark sets the Grouping flag and controls the Go To Group
                // entry.
                if (menuItemVGroupings.Checked)
                {
                    folderSettings |= VirtualFolders.Grouping;
                    menuItemContextGoToGroup.Visible = true;
                }
                else
                {
                    menuItemContextGoToGroup.Visible = false;

                    if (tbGoTo.Text.StartsWith(menuItemContextGoToGroup.Text))
                    {
                        //Reset
                        tbGoTo.ImageIndex = 31;
                        tbGoTo.ToolTipText = "Go To Today Directory";

                        if (Environment.OSVersion.Version.Major > 4 && Environment.OSVersion.Version.Minor > 0)
                        {
                            tbGoTo.Text = "Go To Today....";
                        }
                        else
                        {
                            tbGoTo.Text = "Go To Today";
                        }
                    }
                }

                // The Projects check mark sets the Project flag and controls the Go To Project
                // entry.
                if (menuItemVProjects.Checked)
                {
                    folderSettings |= VirtualFolders.Project;
                    menuItemContextGoToProject.Visible = true;
                }
                else
                {
                    menuItemContextGoToProject.Visible = false;

                    if (tbGoTo.Text.StartsWith(menuItemContextGoToProject.Text))
                    {
                        //Reset
                        tbGoTo.ImageIndex = 31;
                        tbGoTo.ToolTipText = "Go To Today Directory";

                        if (Environment.OSVersion.Version.Major > 4 && Environment.OSVersion.Version.Minor > 0)
                        {
                            tbGoTo.Text = "Go To Today....";
                        }
                        else
                        {
                            tbGoTo.Text = "Go To Today";
                        }
                    }
                }

                // The Workspace check mark controls the Go To Fav entry.
                if (menuItemVWorkspace.Checked)
                {
                    folderSettings |= VirtualFolders.Workspace;
                    menuItemContextGoToFav.Visible = true;
                }
                else
                {
                    menuItemContextGoToFav.Visible = false;

                    if (tbGoTo.Text.StartsWith(menuItemContextGoToFav.Text))
                    {
                        //Reset
                        tbGoTo.ImageIndex = 31;
                        tbGoTo.ToolTipText = "Go To Today Directory";

                        if (Environment.OSVersion.Version.Major > 4 && Environment.OSVersion.Version.Minor > 0)
                        {
                            tbGoTo.Text = "Go To Today....";
                        }
                        else
                        {
                            tbGoTo.Text = "Go To Today";
                        }
                    }
                }

                // News is the last folder checked. If several hidden entries match the button
                // text, the resets repeat the same values, so the order of the checks does not
                // change the result.
                if (menuItemVNews.Checked)
                {
                    folderSettings |= VirtualFolders.News;
                    menuItemContextGoToNews.Visible = true;
                }
                else
                {
                    menuItemContextGoToNews.Visible = false;

                    if (tbGoTo.Text.StartsWith(menuItemContextGoToNews.Text))
                    {
                        //Reset
                        tbGoTo.ImageIndex = 31;
                        tbGoTo.ToolTipText = "Go To Today Directory";

                        if (Environment.OSVersion.Version.Major > 4 && Environment.OSVersion.Version.Minor > 0)
                        {
                            tbGoTo.Text = "Go To Today....";
                        }
                        else
                        {
                            tbGoTo.Text = "Go To Today";
                        }
                    }
                }
                // The flags are saved as an int under the ACTIVE VIRTUAL FOLDERS preference before
                // the tree handler receives them. If SetPref throws, the tree handler keeps its
                // previous value.
                mdPref.SetPref("ACTIVE VIRTUAL FOLDERS", (int)folderSettings);
                // The tree handler gets the same flag set that was just saved, so the displayed
                // folders match the stored preference.
                treeViewHandler.ActiveVirtualFolders = folderSettings;
            }
            catch (Exception e)
            {
                // Errors are logged and rethrown. Menu visibility and button changes made before
                // the failure stay in effect.
                ExceptionHandler.HandleMethodException("Error updating virtual folders to display", e);
                throw e;
            }
        }
        #endregion
    }
}
