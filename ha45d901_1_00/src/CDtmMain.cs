/*
 * Registers a HART DTM entry class with COM and hands the directory holding its own assembly to
 * the base prototype constructor. It also overrides the about dialog to show that assembly's
 * four-part version.
 */
using Microsoft.VisualBasic;
using System;
using System.Runtime.InteropServices;
using System.Runtime.CompilerServices;
using IKS.DTM.FDT.Runtime;
using System.Windows.Forms;
using System.Reflection;
using DtmMainLib.DtmMain;

namespace ha45d901_1_00
{
    [ComVisible(true)]
    [ClassInterface(ClassInterfaceType.None)]
    [Guid(CDtmMain.ClassId)]
    [ProgId(CDtmMain.ProgIdId)]
    [ComClass(CDtmMain.ClassId, CDtmMain.InterfaceId, CDtmMain.EventsId)]
    public class CDtmMain : CDtmMainPrototypeHART, CDtmMain._CDtmMain
    {
        #region "COM GUIDs"
        // These  GUIDs provide the COM identity for this class 
        // and its COM interfaces. If you change them, existing 
        // clients will no longer be able to access the class.
        public const string ClassId = "6FB8FC61-B5E5-43B0-A475-F6ED5F0F8517";
        public const string InterfaceId = "BB662467-E64A-4E8b-B274-D28544C2B6FD";
        public const string EventsId = "AE14940D-E399-45D9-A781-6CA117C9CC60";
        public const string ProgIdId = "ha45d901_1_00.CDtmMain";
        #endregion

        #region COM interface ID's
        [ComVisible(true), Guid(CDtmMain.InterfaceId)]
        public interface _CDtmMain
        {
            [DispId(1)]
            void AboutDialog();
        }
        #endregion

        public static string GetInstallationPath()
        {
            // CodeBase is a URI rather than a plain path, so it is wrapped in Uri and LocalPath
            // turns it back into a file-system path before the file name is stripped.
            System.Uri uri = new System.Uri(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType.Assembly.CodeBase);
            return System.IO.Path.GetDirectoryName(uri.LocalPath);
        }

        /// <summary>
        /// Being static, GetInstallationPath can run before the base constructor, which receives
        /// the folder as its first argument.
        /// </summary>
        public CDtmMain() : base(GetInstallationPath(), false)
        {
        }

        public override void AboutDialog()
        {
            // Additional product about information: open about dialog of the DTM
            String sAbout = "IKS DTM Version: ";
            // Without a runtime context no version is appended, and the box shows only the bare
            // prefix.
            if (null != this.RTContext)
            {
                Version oVersion = Assembly.GetAssembly(this.GetType()).GetName().Version;
                if (null != oVersion)
                {
                    sAbout += string.Format("{0}.{1}.{2}.{3}", oVersion.Major, oVersion.Minor, oVersion.Build, oVersion.Revision);
                }
                else
                {
                    sAbout += "not yet accessible";
                }
            }
            MessageBox.Show(sAbout, "About IKS DTM");
        }
    }
}
