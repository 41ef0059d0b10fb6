// Stand-in for an Android phone's screen and the person holding it: the text screen starts the app on the stand-in device,
// prints what the top window shows after each step, and reads the person's commands (touch, keys, hardware) from standard input.
// Start: dotnet run --project stubs/AndroidDevice -- [--app ASSEMBLY] [--data FOLDER] [--wipe] [--home]
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Reflection;

namespace AndroidDevice
{
    public static class TextScreen
    {
        const string Help = @"Commands (one a line):
  tap ID [N]          tap a view; with N: row N of a list, N stars of a rating bar, value N of a number picker (or the Nth view with that id)
  drag ID FROM TO     hold row FROM of a list and drag it to row TO
  type ID TEXT        type TEXT into a field      done ID     press the keyboard's action key in a field
  back | menu | up | home | launch               the phone's keys, the action bar's up, the launcher icon
  scan TEXT|cancel    hand the camera scanner a barcode      card NUMBER MM/YY|cancel   the card reader
  finger enroll|ok|fail   enrol a fingerprint, or touch the sensor
  location LAT LON    set the device's position   contact NAME EMAIL [PHONE]   add a contact (_ for a space)
  marker [N]          list the markers of the map on the screen, or tap marker N
  geocode LAT LON|cancel   answer where a place the app looks up is
  facebook TOKEN [FIRST LAST EMAIL]|cancel   the Facebook sign-in: the token and the profile it gives (_ for a space)
  web ANSWER|cancel   answer the web page's JavaScript
  push KEY=VALUE ...  a push message (title=..., body=... make its notification)
  notification N      open notification N         open URI    open a link (deep link)
  widget              update the home-screen widget   widget tap ID   tap a widget button
  job                 run the scheduled jobs      wait        let the UI thread and network settle
  screen              print the screen again      help        quit";

        public static int Main(string[] args)
        {
            var appName = Option(args, "--app") ?? "SPOT.Mobile.Client.Android";
            var app = File.Exists(appName) ? Assembly.LoadFrom(appName) : Assembly.Load(appName);
            var data = Option(args, "--data") ?? Path.Combine(Path.GetTempPath(), "android-stand-in", app.GetName().Name);
            if (args.Contains("--wipe") && Directory.Exists(data))
            {
                Directory.Delete(data, true);
            }
            var device = new Device(app, data);
            Console.WriteLine("Android stand-in device: " + app.GetName().Name + " installed, data in " + data + ". Type help for the commands.");
            device.Start(!args.Contains("--home"));
            Console.Write(device.Describe());
            string line;
            while ((line = Console.ReadLine()) != null)
            {
                line = line.Trim();
                if (line == "" || line.StartsWith("#", StringComparison.Ordinal))
                {
                    continue;
                }
                if (line == "quit")
                {
                    break;
                }
                try
                {
                    if (!Execute(device, line))
                    {
                        Console.WriteLine(Help);
                        continue;
                    }
                }
                catch (Exception e) when (e is ArgumentException || e is FormatException || e is IndexOutOfRangeException || e is ArgumentOutOfRangeException)
                {
                    Console.WriteLine("! " + e.Message);
                }
                Console.Write(device.Describe());
            }
            return 0;
        }

        static string Option(string[] args, string name)
        {
            var index = Array.IndexOf(args, name);
            return index >= 0 && index + 1 < args.Length ? args[index + 1] : null;
        }

        // One command; false when it is not one.
        public static bool Execute(Device device, string line)
        {
            var words = line.Split(' ', 2);
            var rest = words.Length > 1 ? words[1].Trim() : "";
            var parts = rest.Split(' ', StringSplitOptions.RemoveEmptyEntries);
            string Answer(string value) => value == "cancel" ? null : value;
            switch (words[0])
            {
                case "tap":
                    device.Tap(parts[0], parts.Length > 1 ? int.Parse(parts[1]) : (int?)null);
                    return true;
                case "drag":
                    device.Drag(parts[0], int.Parse(parts[1]), int.Parse(parts[2]));
                    return true;
                case "type":
                    var space = rest.IndexOf(' ');
                    device.Type(space < 0 ? rest : rest.Substring(0, space), space < 0 ? "" : rest.Substring(space + 1));
                    return true;
                case "done":
                    device.Done(rest);
                    return true;
                case "back":
                    device.Back();
                    return true;
                case "menu":
                    device.Menu();
                    return true;
                case "up":
                    device.Up();
                    return true;
                case "home":
                    device.Home();
                    return true;
                case "launch":
                    device.Launch();
                    return true;
                case "scan":
                case "card":
                case "facebook":
                case "web":
                case "geocode":
                    if (!device.Answer(words[0], Answer(rest)))
                    {
                        Console.WriteLine("! Nothing is waiting for " + words[0]);
                    }
                    return true;
                case "finger" when rest == "enroll":
                    device.FingerprintEnrolled = true;
                    return true;
                case "finger":
                    if (!device.Answer("finger", rest))
                    {
                        Console.WriteLine("! The fingerprint sensor is not waiting for a touch");
                    }
                    return true;
                case "location":
                    device.Location = (double.Parse(parts[0], System.Globalization.CultureInfo.InvariantCulture), double.Parse(parts[1], System.Globalization.CultureInfo.InvariantCulture));
                    return true;
                case "contact":
                    device.Contacts.Add((parts[0].Replace('_', ' '), parts[1], parts.Length > 2 ? parts[2] : null));
                    return true;
                case "marker":
                    var markers = device.Run(() => device.VisibleViews<Android.Gms.Maps.MapView>()
                        .SelectMany(m => m.Map.Markers.Where(k => k.Visible).Select(k => (map: m.Map, marker: k))).ToList());
                    if (parts.Length == 0)
                    {
                        Console.WriteLine(markers.Count == 0 ? "! No map markers on the screen" : string.Join(Environment.NewLine, markers.Select((k, i) => $"[{i}] {k.marker}")));
                        return true;
                    }
                    var (map, marker) = markers[int.Parse(parts[0])];
                    device.Run(() => map.TapMarker(marker));
                    device.Settle();
                    return true;
                case "push":
                    device.Push(parts.Select(p => p.Split('=', 2)).ToDictionary(p => p[0] switch { "title" => "gcm.notification.title", "body" => "gcm.notification.body", _ => p[0] }, p => p.Length > 1 ? p[1].Replace('_', ' ') : ""));
                    return true;
                case "notification":
                    device.TapNotification(int.Parse(rest));
                    return true;
                case "open":
                    device.Open(rest);
                    return true;
                case "widget" when parts.Length == 2 && parts[0] == "tap":
                    device.TapWidget(parts[1]);
                    return true;
                case "widget":
                    device.UpdateWidget();
                    return true;
                case "job":
                    device.RunJobs();
                    return true;
                case "wait":
                    device.Settle();
                    return true;
                case "screen":
                    return true;
                default:
                    return false;
            }
        }
    }
}
