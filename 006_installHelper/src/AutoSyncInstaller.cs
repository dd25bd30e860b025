/*
 * Acts on a mode argument: "i" and "um" call sendeBrodcast on a new SendMessages, "um" after
 * raising this thread to highest priority, while "u" registers autoSync.exe to run on the
 * TimeChange event and then sets ihelper to 0 under a LocalMachine key.
 */
using supportDLLc;
using Microsoft.Win32;
using System.Reflection;
using System.IO;
using System.Threading;

namespace installHelper
{
    class AutoSyncInstaller
    {


        static void Main(string[] args)
        {

            // With no arguments the parameter stays empty, so no branch matches and Main returns
            // without doing anything.
            string parameter="";
            if (args.Length > 0) 
	        {
                parameter = args[0];
	        }

            string currentPath;

            if (parameter == "i")
            {
                SendMessages messages = new SendMessages();
                messages.sendeBrodcast();

            }
            else if (parameter == "u")
            {


                RegistryKey reg =
                    Registry.LocalMachine.CreateSubKey(@"Software\Apps\wetter3MK");

                Notify notification = new Notify();


                // The path comes from the running assembly's folder, so autoSync.exe must sit
                // beside this executable.
                currentPath = Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location);
                // Add trailing separator for directory
                currentPath += @"\";

                notification.RunAppAtEvent(currentPath+"autoSync.exe", NotificationEvent.TimeChange);
                notification.RunAppAtEvent(currentPath + "autoSync.exe", NotificationEvent.TimeChange);

                reg.SetValue("ihelper", 0);
            }

            else if (parameter == "um")
            {
                Thread.CurrentThread.Priority = ThreadPriority.Highest;
                SendMessages messages = new SendMessages();
                messages.sendeBrodcast();
            }
                
        }
    }
}
