using Microsoft.VisualBasic;
using System;
using System.ComponentModel;
using System.Runtime.InteropServices;
using System.Runtime.CompilerServices;
using IKS.DTM.FDT.Runtime;
using System.Drawing;
using DtmMainLib;
using System.Reflection;
using DtmMainLib.GUI;

namespace ha45d901_1_00
{
    [ComVisible(true)]
    [ClassInterface(ClassInterfaceType.None)]
    [Guid(CDtmGUIControl.ClassId)]
    [ProgId(CDtmGUIControl.ProgIdId)]
    [ComClass(CDtmGUIControl.ClassId, CDtmGUIControl.InterfaceId, CDtmGUIControl.EventsId)]
    public class CDtmGUIControl : CJaldetoActiveXInterface, CDtmGUIControl._CDtmGUIControl
    {
        #region "COM GUIDs"
        // These  GUIDs provide the COM identity for this class 
        // and its COM interfaces. If you change them, existing 
        // clients will no longer be able to access the class.
        public const string ClassId = "2A60A959-5DA3-430C-9349-86A5F81C2161";
        public const string InterfaceId = "B9602FE4-DB18-4C9A-8E24-449800C5E3AC";
        public const string EventsId = "350EAF3F-DA30-49DB-A2DB-FD613B5E6AFD";
        public const string ProgIdId = "ha45d901_1_00.CDtmGUIControl";
        #endregion

        #region "COM Registration"
        // This is called during Register.
        [ComRegisterFunction]
        public static void RegisterFunction(System.Type t)
        {
            // Registers the control with the FDT runtime under the HART protocol, so frame
            // applications list it only for HART communication.
            CRTRegisterServices.Register(t, CRTRegisterServices.RTCommProtocolId.commProtocolHART);
        }

        // This is called during Unregister
        [ComUnregisterFunction]
        public static void UnregisterFunction(System.Type t)
        {
            // Removes what RegisterFunction added; both take the same type passed in by regasm.
            CRTRegisterServices.Unregister(t);
        }
        #endregion


        #region COM interface ID's
        /// <summary>
        /// This GUID must equal InterfaceId, because ComClass and the interface attribute name the
        /// same dispatch interface.
        /// </summary>
        [ComVisible(true), Guid(CDtmGUIControl.InterfaceId)]
        public interface _CDtmGUIControl
        {
            /// <summary>
            /// The DispId is part of the late-bound contract, so renumbering it breaks scripts that
            /// call AssemblyName by id.
            /// </summary>
            [DispId(1)]
            string AssemblyName
            {
                [DispId(1)]
                get;
            }
        }
        #endregion

        private IContainer components;

        public CDtmGUIControl() : base()
        {
            // This call is required by the Component Designer.
            this.InitializeComponent();
        }

        /// <summary>
        /// Only managed components are released when disposing is true; the base call still runs on
        /// the finalizer path.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                if (components != null)
                {
                    components.Dispose();
                }
            }
            base.Dispose(disposing);
        }

        // NOTE: The following procedure is required by the Component Designer components 
        // may be modified using the Component Designer
        // Do not modify it using the code editor.
        [System.Diagnostics.DebuggerStepThrough()]

        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            this.Name = "CDtmGUIControl";
            this.Size = new System.Drawing.Size(776, 640);
        }

        public string AssemblyName
        {
            get
            {
                // Returns the full display name (name, version, culture, public key token), so
                // callers can tell which build is loaded.
                return Assembly.GetExecutingAssembly().ToString();
            }
        }
    }
}
