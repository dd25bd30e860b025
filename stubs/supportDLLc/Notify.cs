// Stand-in for the device's notification system (supportDLLc): instead of asking the device to
// start an app at an event, it keeps each request as one line "event<TAB>app" in notify.txt
// beside this assembly, where a run can see it. The event None drops the app's lines.
using System;
using System.Collections.Generic;
using System.IO;
using System.Reflection;

namespace supportDLLc
{
    public enum NotificationEvent
    {
        None,
        TimeChange,
        SystemReset,
        SystemStateOn,
        SystemTimeChange
    }

    public class Notify
    {
        public static readonly string FileName =
            Path.Combine(Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location), "notify.txt");

        public void RunAppAtEvent(string app, NotificationEvent ev)
        {
            List<string> lines = new List<string>();
            if (File.Exists(FileName))
                lines.AddRange(File.ReadAllLines(FileName));
            string line = ev + "\t" + app;
            if (ev == NotificationEvent.None)
                lines.RemoveAll(l => l.EndsWith("\t" + app));
            else if (!lines.Contains(line))
                lines.Add(line);
            File.WriteAllLines(FileName, lines.ToArray());
        }
    }
}
