using System;
using System.IO;
using System.Management;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
namespace licencing
{
	/// <summary>
	/// Decides whether the stored licence type is satisfied on this machine, by matching a
	/// caller-supplied key against a hardware serial or a fixed keyword.
	/// </summary>
	public class clsLicence
	{
		private const string checkaddress = "http://www.bom.gov.au";
		private const string LicenceAddress = "http://licence-server.example/response2.php";
		private bool _DontUseType5;
		public bool DontUseType5
		{
			get
			{
				return _DontUseType5;
			}
			set
			{
				_DontUseType5 = value;
			}
		}
		
		public clsLicence()
		{
			// by default don't use this type of licence since this type is going to be stopped by 1st Nov, 2019 and then we can tidy the code.
			DontUseType5 = true;
		}
		
		
		public bool ValidLicence(string inputst)
		{
			bool ValidLicenceRet = default;
			try
			{
				short type = Conversions.ToShort(PnWModel.clspnwmodel.GetPnWOpt("misc", "licencetype", 0));
				// With DontUseType5 set, types 5 and 6 are accepted without any key check. The
				// constructor sets it to true, so this happens unless a caller clears it.
				if (DontUseType5 && (type == 5 | type == 6))
				{
					type = 0;
					ValidLicenceRet = true;
					return ValidLicenceRet;
				}
				// A type that no case handles falls out of the switch and returns false. Any
				// exception while reading the option or probing hardware also yields false.
				switch (type)
				{
					case 0:
						
						// network computer - compare computer id
						string Drivestring = Path.GetPathRoot(Environment.SystemDirectory);
						string Volnumber = modGetSerials.GetVolNumber(Drivestring);
						// The comparison ignores case, so a key typed in upper or lower case
						// matches the same serial. An empty serial matches only an empty input.
						if (Operators.CompareString(Volnumber, inputst, true) == 0)
						{
							ValidLicenceRet = true;
							return ValidLicenceRet;
						}
						ValidLicenceRet = false;
						return ValidLicenceRet;
					case 1:
					case 7:
						
						// USB - compare usb serial no.
						foreach (DriveInfo Di in DriveInfo.GetDrives())
						{
							if (Di.DriveType == DriveType.Removable)
							{
								// Only the first removable drive that holds licence.dat is
								// checked. If its serial differs, the method returns false without
								// trying later sticks.
								if (File.Exists(Di.Name + "licence.dat"))
								{
									string usbst = GetUSBSerialNumber(Di.Name);
									if (Operators.CompareString(usbst, inputst, true) == 0)
									{
										ValidLicenceRet = true;
										return ValidLicenceRet;
									}
									ValidLicenceRet = false;
									return ValidLicenceRet;
								}
							}
						}
						ValidLicenceRet = false;
						return ValidLicenceRet;
					case 2:
					case 3:

                        // Types 2 and 3 need no hardware and accept only the literal key
                        // "generic", in any case.
                        if (Operators.CompareString(inputst, "generic", true) == 0) { 
                            // user specific this type of licence - LT2 - is now (April 2017) not available - use 0 or 7 or 1 instead
                            ValidLicenceRet = true;
                            return ValidLicenceRet;
                        }
                        ValidLicenceRet = false;
						return ValidLicenceRet;
					
				}
			}
			catch (Exception ex)
			{
				ProjectData.SetProjectError(ex);
				Exception Er = ex;
                ProjectData.ClearProjectError();
            }
			return ValidLicenceRet;
		}

        // Returns the serial number of the USB stick holding the specified drive, or an empty string
        private string GetSerialNumber0(string DriveLetter)
		{
			string GetSerialNumberRet = default;
			ManagementObject objLogicalDisk, objPartition, objDrive;
			string pnpDevID;
			string[] tmpAry;
			string Devicestr;
			try
			{
				Devicestr = "";
				
				//get the object on local disk
				objLogicalDisk = new ManagementObject("Win32_LogicalDisk.DeviceID='" + DriveLetter.TrimEnd('\\') + "'");
				//get the partition object associated with local disk
				foreach (ManagementObject tempLoopVar_objPartition in objLogicalDisk.GetRelated("Win32_DiskPartition"))
				{
					objPartition = tempLoopVar_objPartition;
					//get the physical drive associated with above partition
					foreach (ManagementObject tempLoopVar_objDrive in objPartition.GetRelated("Win32_DiskDrive"))
					{
						objDrive = tempLoopVar_objDrive;
						ManagementClass disks = new ManagementClass("Win32_DiskDrive");
						foreach (ManagementObject disk in disks.GetInstances())
						{
							// The WMI relation hands back only the drive's DeviceID. The full
							// Win32_DiskDrive list is scanned to find the matching instance that
							// carries PnPDeviceID.
							if (Operators.CompareString(disk["DeviceID"].ToString(), objDrive["DeviceID"].ToString(), true) == 0)
							{
								pnpDevID = disk["PnPDeviceID"].ToString();
								if (!pnpDevID.StartsWith("USBSTOR"))
								{
									// drive is not a USB stick
									Devicestr = "";
								}
								else
								{
									// example "USBSTOR\\DISK&VEN_SSK&PROD_MOBILE_DRIVE&REV_0304\\0704191409595E54&0"
									tmpAry = pnpDevID.Split("\\&".ToCharArray());
									// The serial is taken as the second-to-last token after
									// splitting on both '\' and '&'. For the example above that
									// gives "0704191409595E54".
									Devicestr = tmpAry[checked(tmpAry.Length - 2)];
                                }
								break;
							}
						}
					}
				}
				
				GetSerialNumberRet = Devicestr;
			}
			catch (Exception ex)
			{
				ProjectData.SetProjectError(ex);
				Exception er = ex;
                GetSerialNumberRet = "";
				ProjectData.ClearProjectError();
			}
			return GetSerialNumberRet;
		}

        /// <summary>
        /// Holds the raw PnPDeviceID of the last drive examined, USB or not. It keeps its old value
        /// if the lookup throws or finds no drive.
        /// </summary>
        public string USBrawString;
		// Returns the serial number of the USB stick holding the specified drive, or an empty string
		public string GetUSBSerialNumber(string DriveLetter)
		{
			string GetUSBSerialNumberRet = default;
			ManagementObject objLogicalDisk, objPartition, objDrive;
			string pnpDevID, Volnumber;
			try
			{
				Volnumber = "";
                //get the object on local disk
                objLogicalDisk = new ManagementObject("Win32_LogicalDisk.DeviceID='" + DriveLetter.TrimEnd('\\') + "'");
                //get the partition object associated with local disk
                foreach (ManagementObject tempLoopVar_objPartition in objLogicalDisk.GetRelated("Win32_DiskPartition"))
                {
                    objPartition = tempLoopVar_objPartition;
                    //get the physical drive associated with above partition
                    foreach (ManagementObject tempLoopVar_objDrive in objPartition.GetRelated("Win32_DiskDrive"))
                    {
                        objDrive = tempLoopVar_objDrive;
                        ManagementClass disks = new ManagementClass("Win32_DiskDrive");
                        foreach (ManagementObject disk in disks.GetInstances())
                        {
                            if (Operators.CompareString(disk["DeviceID"].ToString(), objDrive["DeviceID"].ToString(), true) == 0)
                            {
                                pnpDevID = disk["PnPDeviceID"].ToString();
                                // Recorded before the USBSTOR check, so a non-USB device ID is
                                // also kept here.
                                USBrawString = pnpDevID;
                                if (!pnpDevID.StartsWith("USBSTOR"))
                                {
                                    // drive is not a USB stick
                                    Volnumber = "";
                                }
                                else
                                {
                                    Volnumber = ExtractSerialNumber(pnpDevID);
                                }
                                break;
							}
						}
					}
				}
				
                GetUSBSerialNumberRet = Volnumber;
            }
			catch (Exception ex)
			{
				ProjectData.SetProjectError(ex);
				Exception er = ex;
                GetUSBSerialNumberRet = "";
				ProjectData.ClearProjectError();
			}
			return GetUSBSerialNumberRet;
		}

        /// <summary>
        /// Returns the text from just after the last '\' up to two characters before the last
        /// '&amp;'. For "...\0704191409595E54&amp;0" that is "0704191409595E54".
        /// </summary>
        private string ExtractSerialNumber(string Strin)
        {
            short slt = checked((short)Strings.InStrRev(Strin, @"\", -1, Constants.vbTextCompare));
            short sep = checked((short)(Strings.InStrRev(Strin, "&", -1, Constants.vbTextCompare) - 2));
            // When the last '&' comes before the last '\', the end is moved to the final
            // character, so the whole tail after '\' is returned.
            if (sep <= slt)  // usb:  USBSTOR\\DISK&VEN_LENOVO&PROD_X230&REV_1.00\\6&395ed0e4&3&060095E6EC98E6D85C420CA1&0
            { sep = checked((short)(Strin.Length - 1)); }

            // InStrRev is 1-based, so slt already indexes the character after '\' in the 0-based
            // Substring. A string longer than short.MaxValue makes the checked casts throw.
            string ExtractSerialNumberRet = Strin.Substring(slt, checked((short)unchecked(sep - slt) + 1));
            return ExtractSerialNumberRet;
        }
    }
}
