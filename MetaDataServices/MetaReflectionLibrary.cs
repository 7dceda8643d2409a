using System;
using System.Reflection;
using MetaDataExceptionManagement;

namespace MetaDataServices
{
	/// <summary>
	/// Summary description for MetaReflectionLibrary.
	/// </summary>
	public class MetaReflectionLibrary
	{
		public MetaReflectionLibrary()
		{			
		}	

		#region External Methods

		public static object GetDataObjectMember(object obj, string membername)
		{
			try
			{
				// An unknown property name gives a null PropertyInfo, so the next line throws and
				// the error reaches the handler.
				PropertyInfo DataObjectProperty = obj.GetType().GetProperty(membername);
				MethodInfo GetMethod = DataObjectProperty.GetGetMethod();
				object[] args = new object[0];
				object objToReturn = GetMethod.Invoke( obj, args);
				return objToReturn;
			}
			catch(Exception e)
			{
				ExceptionHandler.HandleMethodException("Error getting member " + membername, e);
				throw(e);
			}
		}



		public static void SetDataObjectMember(object obj, string membername, object[] args)
		{
			try
			{
				if( args == null)
				{
					// Null args become an empty array, which a property setter will not accept, so
					// a null still leads to an exception from Invoke.
					object[] newobjs = new object[0];
					args = newobjs;
				}
				PropertyInfo DataObjectProperty = obj.GetType().GetProperty(membername);
				MethodInfo SetMethod = DataObjectProperty.GetSetMethod();
				SetMethod.Invoke( obj,args);
			}
			catch(Exception e)
			{
				ExceptionHandler.HandleMethodException("Error setting member " + membername, e);
				throw(e);
			}
		}

		// easier version of setting a member when you only want one argument
		public static void SetDataObjectMember(object obj, string membername, object arg)
		{
			// A null arg becomes a one-element array holding null, so the setter receives null
			// rather than no arguments.
			object[] args = {arg};
			SetDataObjectMember(obj, membername, args);
		}


		public static object InvokeDataObjectMethod(object obj, string methodname)
		{
			object[] args = new object[0];
			object objReturn = InvokeDataObjectMethod( obj, methodname, args);
			return objReturn;
		}

		// easier version of calling a method that only has 1 argument
		public static object InvokeDataObjectMethod(object obj, string methodname, object arg)
		{
			object[] args = {arg};
			object objReturn = InvokeDataObjectMethod( obj, methodname, args);
			return objReturn;
		}

		// calls a method on a data object and returns an
		// object that may or may not be null
		public static object InvokeDataObjectMethod(object obj, string methodname, object[] args)
		{
			try
			{
				if( obj == null)
				{
					throw new System.ArgumentNullException("obj");
				}
			
				if( args == null)
				{
					object[] newobjs = new object[0];
					args = newobjs;
				}
				
				// get the types of the argument and get the method being called -
				// this can be ambiguous and in some cases this method may not work since 
				// there is no way to have an "out" attribute in C# for a method argument
				Type[] argtypes = new Type[args.Length];
				for( int i = 0; i < args.Length; i++)
				{					
					if( args[i] == null)
					{
						// a null argument has no type, so let the default binder pick the overload
						return obj.GetType().InvokeMember( methodname, BindingFlags.InvokeMethod | BindingFlags.Public | BindingFlags.Instance | BindingFlags.Static, null, obj, args);
					}
					argtypes[i] = args[i].GetType();
				}

				// now call the method and return the appropriate type
				MethodInfo TheMethod = obj.GetType().GetMethod( methodname, argtypes);
				// GetMethod returns null when no overload matches, so Invoke throws and the error
				// is rethrown.
				object objReturn = TheMethod.Invoke( obj, args);

				return objReturn;
			}
			catch(Exception e)
			{
				ExceptionHandler.HandleMethodException("Error invoking method " + methodname, e);
				throw(e);
			}
		}

		public static bool IsMethodValid( object obj, string methodname)
		{
			try
			{
				if( obj == null)
				{
					throw new System.ArgumentNullException("obj");
				}
			
				// get the types of the data object

				Type thisType = obj.GetType();

				try
				{
					// now check for the method we want to call - if valid we can call the method
					MethodInfo[] methodInfo = thisType.GetMethods();
					
					if( methodInfo != null)
					{
						for( int j = 0; j < methodInfo.GetLength(0); j++)
						{
							if( methodInfo[j].Name.Equals(methodname))
							{
								return true;
							}
						}

						return false;
					}

					return false;
				}
				catch
				{
					return false;
				}
			}
			catch(Exception e)
			{
				ExceptionHandler.HandleMethodException("Error testing valid method", e);
				throw(e);
			}
		}
					   
		public static bool IsMemberValid( object obj, string membername)
		{
			try
			{
				if( obj == null)
				{
					throw new System.ArgumentNullException("obj");
				}
			
				// get the types of the data object

				Type thisType = obj.GetType();

				try
				{
					// now check for the member we want to use - if valid we can use the member
					MemberInfo[] memberInfo = thisType.GetMember(membername);
					
					if( memberInfo != null && memberInfo.Length > 0)
					{
						return true;
					}

					return false;
				}
				catch
				{
					return false;
				}
			}
			catch(Exception e)
			{
				ExceptionHandler.HandleMethodException("Error testing valid member", e);
				throw(e);
			}
		}
		#endregion
	}
}
