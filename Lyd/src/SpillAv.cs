/*
 * Exposes the native sndPlaySound function from coredll.dll to managed code via P/Invoke.
 */
using System.Runtime.InteropServices;

namespace Lyd
{
    public class SpillAv
    {
        [DllImport("coredll.dll", EntryPoint = "sndPlaySound", CharSet = CharSet.Auto)]
        public static extern bool sndPlaySound(string lpszSoundname, uint fuSound);
    }
}
