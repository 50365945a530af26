/*
 * Reports whether the machine has an internet connection by calling the Windows wininet
 * InternetGetConnectedState function and returning its result directly.
 */
using System;
using System.Runtime.InteropServices;

namespace AuditaNET.Classes
{
    public class CLS_Internet
    {
        [DllImport("wininet.dll")]
        private extern static bool InternetGetConnectedState(ref int description, int reservedValue);

        public static Boolean isConnectedtoInternet()
        {
            int description = 0;
            return InternetGetConnectedState(ref description, 0);
        }
    }
}
