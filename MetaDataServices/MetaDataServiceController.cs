using System;
using System.ServiceProcess;
using Microsoft.Win32;

using MetaDataExceptionManagement;

namespace MetaDataServices
{
	/// <summary>
	/// Service controller that can read and change the start mode of the service.
	/// </summary>
	public class MetaDataServiceController : ServiceController
	{


		public  ServiceStartMode StartMode
		{
			get
			{

				try
				{

					// OpenSubKey returns null for an unknown service; the cast below then throws
					// and the catch reports Disabled.
					RegistryKey ret = Registry.LocalMachine.OpenSubKey("SYSTEM\\CurrentControlSet\\Services\\" + this.ServiceName);

					int modeValue = -1;

					try
					{
						modeValue = (int)ret.GetValue("Start");
						if(ret != null)
							ret.Close();
						ret = null;

					}
					catch
					{
						if(ret != null)
							ret.Close();
						ret = null;
						return ServiceStartMode.Disabled;
					}

					// Registry Start values 0 (boot), 1 (system) and 2 (auto) are all reported as
					// Automatic, 3 as Manual, and 4 or anything else as Disabled.
					switch (modeValue)
					{ 
						case 0:
							return ServiceStartMode.Automatic; 

						case 1:   
							return ServiceStartMode.Automatic; 

						case 2:
							return ServiceStartMode.Automatic;

						case 3:
							return ServiceStartMode.Manual;

						case 4:
							return ServiceStartMode.Disabled;		

						default:
							return ServiceStartMode.Disabled;
					}

				}
				catch(Exception e)
				{
					MetaDataExceptionManagement.ExceptionHandler.HandleMethodException("Error checking start mode of service", e);
				}

				return ServiceStartMode.Disabled;

			}
			// Only Automatic, Manual or Disabled are accepted. Errors are logged but not rethrown,
			// so the caller is not told when the change fails.
			set
			{

				try
				{

					// see if the enum value is outside of the acceptable range
					if (value != ServiceStartMode.Automatic && value != ServiceStartMode.Manual && value != ServiceStartMode.Disabled)
					{
						throw new Exception("The valid values are Automatic, Manual or Disabled");
					}

					// With no service name set, the call does nothing.
					if (this.ServiceName != null)
					{

						// open the service in WMI                          
						string myPath = "Win32_Service.Name='" + this.ServiceName + "'";
						System.Management.ManagementPath managementPath = new System.Management.ManagementPath(myPath);
					
						// Get the object
						System.Management.ManagementObject mo = new System.Management.ManagementObject(managementPath);
                    
						// setup the method parameters
						object[] methodParams = new object[1];
						methodParams[0] = value;

						// call the method and let WMI do the work
						mo.InvokeMethod("ChangeStartMode", methodParams);

					}

				}
				catch(Exception e)
				{
					MetaDataExceptionManagement.ExceptionHandler.HandleMethodException("Error checking start mode of service", e);
				}

			}
		}

	}
}
