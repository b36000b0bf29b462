/*
 * Implements the IDTExtensibility2 add-in lifecycle as a COM-visible class; only OnConnection does
 * work, keeping the host application and add-in instance objects it is given, while the other
 * callbacks return without action.
 */
using System;
using System.Runtime.InteropServices;
using Extensibility;

namespace KhmerLexicon
{
    /// <summary>
    /// The fixed Guid and ProgId are how COM identifies this class, so changing either changes how
    /// hosts locate it.
    /// </summary>
    [Guid("794C7918-F8AA-4BBF-9504-AD8F84A814FC"), ProgId("KhmerLexicon.Connect")]
    public class Connect : IDTExtensibility2
    {
        private object applicationObject;
        private object addInInstance;
        public Connect()
        {
        }
        
        public void OnBeginShutdown(ref Array custom)
        {
        }
        public void OnAddInsUpdate(ref Array custom)
        {
        }
        public void OnStartupComplete(ref Array custom)
        {
        }
        public void OnDisconnection(ext_DisconnectMode RemoveMode, ref Array custom)
        {
        }
        public void OnConnection(object application, ext_ConnectMode connectMode, object addInInst, ref Array custom)
        {
            applicationObject = application;
            addInInstance = addInInst;
        }
    }
}
