/*
 * Declares a COM interface, imported by its GUID over IUnknown, with two stream methods; because
 * of PreserveSig they return the HRESULT as an int instead of throwing.
 */
using System;
using System.Runtime.InteropServices;
using System.Runtime.InteropServices.ComTypes;
using Microsoft.Win32;
using Debug=System.Diagnostics.Debug;
using MetaDataExceptionManagement;

namespace Win32Library
{
	public class Ole32Library
	{
		public Ole32Library()
		{
		}

    [Guid("0000000b-0000-0000-C000-000000000046"), ComImport,InterfaceType(ComInterfaceType.InterfaceIsIUnknown)]
    public interface UCOMIStorage 
    {
      /// <summary>
      /// Declaration order fixes the vtable slots after the IUnknown methods, so these two methods
      /// must stay in this order.
      /// </summary>
      [PreserveSig] int CreateStream([MarshalAs(UnmanagedType.LPWStr)] string pwcsName, int grfMode, int reserved1, int reserved2, [MarshalAs(UnmanagedType.Interface)] ref UCOMIStream stream);

      [PreserveSig] int OpenStream([MarshalAs(UnmanagedType.LPWStr)] string wcsName, IntPtr reserved1, int grfMode, int reserved2, [MarshalAs(UnmanagedType.Interface)] ref UCOMIStream stream);            
    }
	}
}
