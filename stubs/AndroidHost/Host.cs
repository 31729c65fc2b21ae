// Part of stubs/AndroidHost, the stand-in for the Android device and the app's Android head
// (MainActivity's part): starts Xamarin.Forms and the App, shows each page as text and takes
// touches from a reader:
//   tap <#number|text>     touch a button, list item, tappable view or dialog button
//   type <#number> <text>  type into an entry (then Completed), or choose a picker item
//   back                   the device's back button      show   print the screen again
//   wait <ms>              let the app work for a while   quit   end the app
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Threading;
using Xamarin.Forms;
using Xamarin.Forms.Internals;

namespace AndroidHost
{
    public sealed class Host
    {
        private readonly MainLoop loop = new();
        private readonly Screen screen = new();
        private readonly List<List<Screen.Target>> dialogs = new();
        private readonly TextWriter output;
        private volatile bool running = true;
        private string lastShown;
        private Application app;

        public Host(TextWriter output) => this.output = output;

        /// <summary>Starts the app made by createApp and runs the touches read from input until quit or end of input.</summary>
        public void Run(Func<Application> createApp, TextReader input)
        {
            SynchronizationContext.SetSynchronizationContext(loop);
            Xamarin.Essentials.Platform.Init(loop);
            Device.PlatformServices = new HostPlatform(loop, () => running = false);
            Device.Info = new HostDeviceInfo();
            Device.SetIdiom(Environment.GetEnvironmentVariable("WELSANEX_IDIOM") == "Phone" ? TargetIdiom.Phone : TargetIdiom.Tablet);
            DependencyService.Register<ISystemResourcesProvider, HostSystemResources>();
            SubscribeDialogs();

            loop.Post(() =>
            {
                app = createApp();
                Application.Current = app;
                app.SendStart();
            });

            using var ready = new SemaphoreSlim(0);
            var reader = new Thread(() =>
            {
                string line;
                while (running && (line = input.ReadLine()) != null)
                {
                    var command = line;
                    loop.Post(() => Handle(command));
                    ready.Wait();
                }
                loop.Post(() => running = false);
            }) { IsBackground = true };

            loop.RunUntilIdle(500);
            Show(force: true);
            reader.Start();
            while (running)
            {
                if (loop.RunOne(300)) continue;
                Show(force: false);
                if (pendingCommand) { pendingCommand = false; ready.Release(); }
            }
            ready.Release();
        }

        private bool pendingCommand;

        private void Handle(string line)
        {
            pendingCommand = true;
            var parts = line.Trim().Split(' ', 2, StringSplitOptions.RemoveEmptyEntries);
            if (parts.Length == 0) return;
            var arg = parts.Length > 1 ? parts[1].Trim() : "";
            output.WriteLine($"> {line.Trim()}");
            switch (parts[0].ToLowerInvariant())
            {
                case "quit":
                case "exit":
                    running = false;
                    return;
                case "show":
                    lastShown = null;
                    return;
                case "wait":
                    var until = DateTime.UtcNow.AddMilliseconds(int.TryParse(arg, out var ms) ? ms : 1000);
                    while (DateTime.UtcNow < until) loop.RunOne(50);
                    return;
                case "back":
                    var page = Screen.VisiblePage(app);
                    if (page != null && !page.SendBackButtonPressed())
                    {
                        if (app.MainPage.Navigation.ModalStack.Count > 0) app.MainPage.Navigation.PopModalAsync();
                        else if (app.MainPage is NavigationPage nav && nav.StackDepth > 1) nav.PopAsync();
                        else running = false;
                    }
                    return;
                case "tap":
                    var target = screen.Find(arg);
                    if (target?.Tap == null) output.WriteLine($"! nothing to tap named \"{arg}\"");
                    else target.Tap();
                    return;
                case "type":
                    var words = arg.Split(' ', 2);
                    var field = screen.Find(words[0].StartsWith("#") ? words[0] : "#" + words[0]);
                    if (field?.Type == null) output.WriteLine($"! no entry numbered \"{words[0]}\"");
                    else field.Type(words.Length > 1 ? words[1] : "");
                    return;
                default:
                    output.WriteLine("! commands: tap <#n|text>, type <#n> <text>, back, show, wait <ms>, quit");
                    return;
            }
        }

        /// <summary>Prints the screen when it differs from what was last printed (or always when forced).</summary>
        private void Show(bool force)
        {
            var page = Screen.VisiblePage(app);
            EnablePlatform(page);
            var text = screen.Render(page, dialogs.SelectMany(d => d));
            if (!force && text == lastShown) return;
            lastShown = text;
            output.Write(text);
            output.Flush();
        }

        private Page appearing;

        /// <summary>Does for the shown page what the Android renderers do: marks it live and sends Appearing.</summary>
        private void EnablePlatform(Page page)
        {
            if (page == null || page == appearing) return;
            appearing?.SendDisappearing();
            appearing = page;
            for (Element e = page; e != null; e = e.Parent)
                if (e is VisualElement ve) IsPlatformEnabled.SetValue(ve, true);
            if (app.MainPage != null) IsPlatformEnabled.SetValue(app.MainPage, true);
            page.SendAppearing();
        }

        private static readonly PropertyInfo IsPlatformEnabled =
            typeof(VisualElement).GetProperty("IsPlatformEnabled", BindingFlags.Instance | BindingFlags.Public | BindingFlags.NonPublic);

        private static string Signal(string name) =>
            (string)typeof(Page).GetField(name, BindingFlags.Static | BindingFlags.Public | BindingFlags.NonPublic).GetValue(null);

        /// <summary>Alerts, action sheets and prompts, shown under the page until a button of theirs is tapped.</summary>
        private void SubscribeDialogs()
        {
            MessagingCenter.Subscribe<Page, AlertArguments>(this, Signal("AlertSignalName"), (_, a) =>
                Dialog("alert", $"{a.Title} {a.Message}", null, (a.Accept, () => a.SetResult(true)), (a.Cancel, () => a.SetResult(false))));
            MessagingCenter.Subscribe<Page, ActionSheetArguments>(this, Signal("ActionSheetSignalName"), (_, a) =>
                Dialog("sheet", a.Title, null, a.Buttons.Append(a.Destruction).Append(a.Cancel).Select(b => (b, (Action)(() => a.SetResult(b)))).ToArray()));
            MessagingCenter.Subscribe<Page, PromptArguments>(this, Signal("PromptSignalName"), (_, a) =>
            {
                var typed = a.InitialValue ?? "";
                Dialog("prompt", $"{a.Title} {a.Message}", s => typed = s, (a.Accept, () => a.SetResult(typed)), (a.Cancel, () => a.SetResult(null)));
            });
        }

        private void Dialog(string kind, string text, Action<string> type, params (string Text, Action Answer)[] buttons)
        {
            var group = new List<Screen.Target> { new() { Kind = kind, Text = (text ?? "").Trim(), Type = type } };
            foreach (var (label, answer) in buttons.Where(b => !string.IsNullOrEmpty(b.Text)))
                group.Add(new Screen.Target { Kind = "dialog", Text = label, Tap = () => { dialogs.Remove(group); answer(); } });
            dialogs.Add(group);
        }
    }
}
