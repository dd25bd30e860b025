// Stand-in for the device's broadcast message (supportDLLc): instead of telling every window on
// the device to refresh, it writes one line to standard output.
using System;

namespace supportDLLc
{
    public class SendMessages
    {
        public void sendeBrodcast()
        {
            Console.WriteLine("broadcast: refresh");
        }
    }
}
