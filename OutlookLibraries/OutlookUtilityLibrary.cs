/*
 * Late-bound helpers that read or write properties and call methods on an object by name through
 * reflection, test whether an item's Parent is a given folder, release COM references and detect
 * an Outlook install from the registry. GetDataObjectMember hides every failure as null, while the
 * setters, invokers and IsParent report failures through ExceptionHandler.HandleMethodException
 * and then rethrow them.
 */
using System;
using System.Reflection;
using Microsoft.Win32;
using MetaDataExceptionManagement;
using Microsoft.Office.Interop.Outlook;
using Exception = System.Exception;

namespace OutlookLibraries
{
	/// <summary>
	/// OutlookUtilityLibrary:	Provides access to .NET reflection & outlook libraries
	/// </summary>
	public class OutlookUtilityLibrary {
		#region [STATIC METHOD] GetDataObjectMember
		/// <summary>
		/// This returns null for a missing property, a property with no public getter or a getter
		/// that throws, so a null result cannot be told apart from a property whose value is null.
		/// </summary>
		public static object GetDataObjectMember(object obj, string membername)
		{
			try
			{
				PropertyInfo		pi;
				MethodInfo			mi;
				object				result;
				pi = obj.GetType().GetProperty( membername );
				// This throw only jumps to the catch below, which turns it into a null return.
				if (pi==null) throw new System.ApplicationException("Invalid property");
				mi = pi.GetGetMethod( );
				result = mi.Invoke( obj, new object[] { } );
				return result;
			}
			catch
			{
				return null;
			}
		}
		#endregion

		#region [STATIC METHOD] SetDataObjectMember
		public static void SetDataObjectMember(object obj, string membername, object arg)
		{
			SetDataObjectMember(obj, membername, new object[] { arg });
		}

		public static void SetDataObjectMember(object obj, string membername, object[] args)
		{
			try
			{
				PropertyInfo		pi;
				MethodInfo			mi;

				if (args == null) args = new object[] { };
				pi = obj.GetType().GetProperty( membername );
				// GetSetMethod returns only a public setter, and when the property or setter is
				// absent the null reference throws, so the error is reported and rethrown like any
				// setter error.
				mi = pi.GetSetMethod( );
				mi.Invoke( obj, args );
			}
			catch (Exception e)
			{
				ExceptionHandler.HandleMethodException("Error setting member " + membername, e);
				throw e;
			}
		}
		#endregion

		#region [STATIC METHOD] InvokeDataObjectMethod
		public static object InvokeDataObjectMethod(object obj, string methodname)
		{
			return InvokeDataObjectMethod(obj, methodname, new object[] { });
		}

		public static object InvokeDataObjectMethod(object obj, string methodname, object arg)
		{
			// Passing null here produces a one-element array holding null, which sends the call
			// down the InvokeMember path below.
			return InvokeDataObjectMethod(obj, methodname, new object[] { arg });
		}

		public static object InvokeDataObjectMethod(object obj, string methodname, object[] args)
		{
			try
			{
				Type[]				types;
				int					i;
				MethodInfo			mi;
				object				result;

				if (args == null) args = new object[] { };
				types = new Type[args.Length];
				// Overloads are matched on the runtime types of the arguments, so a subclass value
				// may miss a method declared with a base type. A null argument has no type, so the
				// default binder picks the overload.
				for (i=0; i<args.Length; i++)
				{
					if (args[i] == null) return obj.GetType().InvokeMember( methodname, BindingFlags.InvokeMethod | BindingFlags.Public | BindingFlags.Instance | BindingFlags.Static, null, obj, args );
					types[i] = args[i].GetType();
				}

				// This looks up a public method whose parameters accept the argument types; for
				// example, args {"a", 5} look for methodname taking String and Int32, and when
				// none is found GetMethod gives null and Invoke throws into the catch.
				mi = obj.GetType().GetMethod( methodname, types );
				result = mi.Invoke( obj, args );
				return result;
			}
			catch (Exception e)
			{
				ExceptionHandler.HandleMethodException("Error invoking method " + methodname, e);
				throw e;
			}
		}
		#endregion

		#region [STATIC METHOD] IsParent
		public static bool IsParent(object obj, string entryId, string parentName)
		{
			try
			{
				// A null, empty or all-blank entryId counts as no match, and the object is never
				// touched.
				if (entryId == null || entryId.Trim().Length == 0) return false;

				PropertyInfo		pi;
				bool				blnMatch;
				MethodInfo			mi;
				object				result;
				MAPIFolder			folder;
				pi = obj.GetType().GetProperty( "Parent" );
				if (pi != null)
				{
					blnMatch = false;
					mi = pi.GetGetMethod( );
					result = mi.Invoke( obj, new object[] { } );
					try
					{
						folder = ((MAPIFolder)result);
						// Both the folder name and the EntryID must match, compared ordinally and
						// case-sensitively, and a Parent that is not a MAPIFolder fails the cast
						// and counts as no match.
						if (folder.Name.Equals( parentName ) &&
							folder.EntryID.Equals( entryId )) blnMatch = true;
							else blnMatch = false;
					}
					catch { blnMatch = false; }
					// The Parent reference is released whether or not it matched, and release
					// errors are ignored so they cannot change the answer.
					try { if (result != null) OutlookUtilityLibrary.ReleaseComObject( result ); result = null; } catch { }
					return blnMatch;
				}
				return false;
			}
			catch (Exception e)
			{
				ExceptionHandler.HandleMethodException("Error determining existence of parent", e);
				throw e;
			}
		}
		#endregion
		
		#region [STATIC METHOD] ReleaseComObject
		/// <summary>
		/// Releases a COM object; any other object, such as a stand-in's, is left to the garbage
		/// collector, since Marshal.ReleaseComObject throws on it.
		/// </summary>
		public static void ReleaseComObject(object obj)
		{
			if (obj != null && System.Runtime.InteropServices.Marshal.IsComObject(obj))
			{
				System.Runtime.InteropServices.Marshal.ReleaseComObject(obj);
			}
		}
		#endregion

		#region [STATIC METHOD] IsOutlookInstalled
		/// <summary>
		/// This returns true only when the App Paths key for OUTLOOK.EXE exists under
		/// HKEY_LOCAL_MACHINE, and a missing key or any registry error gives false.
		/// </summary>
		public static bool IsOutlookInstalled()
		{
			try
			{
				RegistryKey		lm;
				try
				{
					// Access the registry
					lm = Registry.LocalMachine;

					// Get the Outlook REGKEY
					if (lm.OpenSubKey("SOFTWARE\\Microsoft\\Windows\\CurrentVersion\\App Paths\\OUTLOOK.EXE") != null)
						return true;
					else
						return false;
				}
				catch 
				{
					return false;
				}
			}
			catch (Exception e)
			{
				ExceptionHandler.HandleMethodException("Error checking if outlook is installed", e);
				throw e;
			}
		}
		#endregion
	}
}
