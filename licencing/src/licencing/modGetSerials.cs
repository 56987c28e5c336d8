/*
 * Reads hardware identifiers through WMI for the licence checks. GetVolNumber passes a drive root
 * to MachineSignature, which looks for a ready fixed drive whose name matches that root, ignoring
 * case, and then asks DriveSN for that drive's volume serial number. GetVolNumber0 gets the same
 * property through a late-bound WMI query instead. GetCPUSerialNumber joins the ProcessorId of
 * each processor into one string. The methods share no state.
 */
using System;
using System.Collections;
using System.IO;
using System.Management;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

namespace licencing
{
	internal static class modGetSerials
	{
        #region  Getting Volume Serial Numbers

        /// <summary>
        /// Returns an empty string when no ready fixed drive matches, for example when the root is
        /// passed as "C:" without the backslash that DriveInfo.Name carries ("C:\").
        /// </summary>
        internal static string GetVolNumber(string sDir)
        {
            return MachineSignature(sDir);
        }


        //Returns the value of the volume serial no for the specified drive.

        internal static string GetVolNumber0(string sDir)
        {
            string GetVolNumber0Ret = default;
            string Server;
            string WMIQuery;
            object LogicalDiskObjs;
            // The first two characters turn "C:\" into "C:" to match the Name column, so an sDir
            // shorter than two characters throws.
            string sDL = sDir.Substring(0, 2);

            // wmi query for all to get a serial number

            WMIQuery = "Select * from Win32_LogicalDisk Where Name = '" + sDL + "'";
            Server = ".";
            object objCIMV2 = Interaction.GetObject("winmgmts:{impersonationLevel=impersonate}!\\\\" + Server + "\\root\\cimv2");
            LogicalDiskObjs = NewLateBinding.LateGet(objCIMV2, null, "ExecQuery", new object[] { WMIQuery }, null, null, null);

            // Only the first row is read; if the query returns no rows, the result stays null.
            foreach (object VolObj in (IEnumerable)LogicalDiskObjs)
            {
                GetVolNumber0Ret = Conversions.ToString(NewLateBinding.LateGet(VolObj, null, "VolumeSerialNumber", new object[] { }, null, null, null));
                break;
            }

            return GetVolNumber0Ret;
        }

        /// <summary>
        /// DriveLetter must be in the "C:" form, because it becomes the key of the
        /// Win32_Logicaldisk object.
        /// </summary>
        private static string DriveSN(string DriveLetter)
        {
            //create an object for the specified drive
            ManagementObject ldskObject = new
                          ManagementObject(String.Format(
                              "Win32_Logicaldisk='{0}'", DriveLetter));

            //retrieve the drive name
            string tmp = ldskObject.Properties["VolumeName"].Value.ToString();

            //Retrieve and return the drive serial number
            return ldskObject.Properties["VolumeSerialnumber"].Value.ToString();
        }

        private static string MachineSignature(string sDir)
        {
            //returns the VolumeSerialnumber of the fixed drive whose root is sDir

            string MachineSignatureRet = "";
            DriveInfo[] MyDrives = DriveInfo.GetDrives();
            foreach (DriveInfo DI in MyDrives)
            {
                if (DI.DriveType == DriveType.Fixed && DI.IsReady && Operators.CompareString(DI.Name, sDir, true) == 0)
                {
                    // Drops the trailing backslash, so "C:\" is passed as "C:".
                    MachineSignatureRet = DriveSN(DI.Name.Substring(0, 2));
                    break;
                }
            }

            return MachineSignatureRet;
        }
        #endregion
        #region processor serial number

        internal static string GetCPUSerialNumber()
        {
            try
            {
                string Server;

                Server = ".";
                object objSWbemServices = Interaction.GetObject("winmgmts:{impersonationLevel=impersonate}!\\\\" + Server + "\\root\\cimv2");
                object DriveLetterVolume = NewLateBinding.LateGet(objSWbemServices, null, "ExecQuery", new object[] { "Select * from Win32_Processor" }, null, null, null);

                string Str = "";

                foreach (object item in (IEnumerable)DriveLetterVolume)
                {
                    // Each id gets a ", " prefix, so two processors give ", A, B".
                    Str = Conversions.ToString(Str + ", " + NewLateBinding.LateGet(item, null, "ProcessorId", new object[] { }, null, null, null));
                }
                // Removes the leading separator, so ", A, B" becomes "A, B"; an empty result is
                // returned unchanged.
                if (Str.Length > 0)
                    Str = Str.Substring(2);

                return Str;
            }
            catch (Exception ex)
            {
                // On any failure the message is shown in a box titled with this method's name, and
                // an empty string is returned.
                ProjectData.SetProjectError(ex);
                Exception Er = ex;
                Interaction.MsgBox(Er.Message, MsgBoxStyle.Information, System.Reflection.MethodBase.GetCurrentMethod().Name);
                ProjectData.ClearProjectError();
                return "";
            }
        }

        #endregion
    }
}
