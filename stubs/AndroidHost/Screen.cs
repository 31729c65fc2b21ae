// Part of stubs/AndroidHost, the stand-in for the Android device's screen: shows the current page
// as text (title, labels, entries, buttons, list items) and finds what a touch names.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using Xamarin.Forms;

namespace AndroidHost
{
    public sealed class Screen
    {
        /// <summary>Something on screen that takes a touch or text, numbered as shown.</summary>
        public sealed class Target
        {
            public string Kind;
            public string Text;
            public Action Tap;
            public Action<string> Type;
        }

        public List<Target> Targets { get; } = new();
        private readonly Dictionary<(object List, object Item), View> itemViews = new();

        /// <summary>The page a person would see: the top modal page, else the main page's current page.</summary>
        public static Page VisiblePage(Application app)
        {
            var page = app?.MainPage;
            if (page == null) return null;
            var modal = page.Navigation.ModalStack;
            if (modal.Count > 0) page = modal[modal.Count - 1];
            while (true)
            {
                switch (page)
                {
                    case NavigationPage nav when nav.CurrentPage != null: page = nav.CurrentPage; continue;
                    // A presented flyout is treated as the whole screen, while on a device it
                    // slides over the detail, which stays drawn behind it.
                    case FlyoutPage flyout when flyout.Detail != null: page = flyout.IsPresented ? flyout.Flyout : flyout.Detail; continue;
                    case TabbedPage tabs when tabs.CurrentPage != null: page = tabs.CurrentPage; continue;
                    case CarouselPage carousel when carousel.CurrentPage != null: page = carousel.CurrentPage; continue;
                }
                return page;
            }
        }

        public string Render(Page page, IEnumerable<Target> dialogs)
        {
            Targets.Clear();
            var sb = new StringBuilder();
            sb.AppendLine($"=== {page?.Title ?? page?.GetType().Name ?? "(no page)"} ===");
            if (page != null)
            {
                foreach (var item in page.ToolbarItems)
                    Add(sb, 1, "toolbar", item.Text, () => ((IMenuItemController)item).Activate(), null);
                Walk(page, sb, 1);
            }
            foreach (var d in dialogs)
                Add(sb, 1, d.Kind, d.Text, d.Tap, d.Type);
            return sb.ToString();
        }

        private Target Add(StringBuilder sb, int depth, string kind, string text, Action tap, Action<string> type)
        {
            var t = new Target { Kind = kind, Text = text ?? "", Tap = tap, Type = type };
            Targets.Add(t);
            sb.Append(' ', depth * 2).AppendLine($"[{Targets.Count}] {kind}: {t.Text}");
            return t;
        }

        private static string LabelText(Label l) =>
            l.FormattedText != null ? string.Concat(l.FormattedText.Spans.Select(s => s.Text)) : l.Text;

        /// <summary>All label and button texts inside an element, joined, for naming a tappable.</summary>
        public static string TextsOf(Element e)
        {
            var parts = new List<string>();
            void Collect(Element x)
            {
                if (x is VisualElement v && !v.IsVisible) return;
                switch (x)
                {
                    case Label l when !string.IsNullOrWhiteSpace(LabelText(l)): parts.Add(LabelText(l).Trim()); break;
                    case Button b when !string.IsNullOrWhiteSpace(b.Text): parts.Add(b.Text.Trim()); break;
                    case Entry en when !string.IsNullOrWhiteSpace(en.Text): parts.Add(en.Text.Trim()); break;
                }
                foreach (var c in ((IElementController)x).LogicalChildren) Collect(c);
            }
            Collect(e);
            return string.Join(" | ", parts);
        }

        private void Walk(Element e, StringBuilder sb, int depth)
        {
            if (e is VisualElement ve && !ve.IsVisible) return;
            var taps = (e as View)?.GestureRecognizers.OfType<TapGestureRecognizer>().ToList();
            switch (e)
            {
                case Label l:
                    if (taps?.Count > 0) Add(sb, depth, "tap", LabelText(l), () => taps.ForEach(g => g.SendTapped(l)), null);
                    else if (!string.IsNullOrWhiteSpace(LabelText(l))) sb.Append(' ', depth * 2).AppendLine(LabelText(l));
                    return;
                case Entry en:
                    Add(sb, depth, "entry", $"{en.Text} ({en.Placeholder})", null, s => { en.Text = s; en.SendCompleted(); });
                    return;
                case Editor ed:
                    Add(sb, depth, "editor", $"{ed.Text} ({ed.Placeholder})", null, s => { ed.Text = s; ed.SendCompleted(); });
                    return;
                case SearchBar sbar:
                    Add(sb, depth, "search", $"{sbar.Text} ({sbar.Placeholder})", null, s => { sbar.Text = s; ((ISearchBarController)sbar).OnSearchButtonPressed(); });
                    return;
                case Switch sw:
                    Add(sb, depth, "switch", sw.IsToggled ? "on" : "off", () => sw.IsToggled = !sw.IsToggled, null);
                    return;
                case CheckBox cb:
                    Add(sb, depth, "checkbox", cb.IsChecked ? "checked" : "unchecked", () => cb.IsChecked = !cb.IsChecked, null);
                    return;
                case Picker p:
                    Add(sb, depth, "picker", $"{(p.SelectedIndex >= 0 ? p.Items[p.SelectedIndex] : "")} (items: {string.Join(", ", p.Items)})", null, s =>
                        p.SelectedIndex = p.Items.ToList().FindIndex(i => string.Equals(i, s, StringComparison.OrdinalIgnoreCase)));
                    return;
                case Button b:
                    // A disabled button is left out of the screen and its numbering, while a
                    // device still shows it greyed out.
                    if (b.IsEnabled) Add(sb, depth, "button", string.IsNullOrWhiteSpace(b.Text) ? b.ImageSource?.ToString() ?? b.StyleId ?? "(icon)" : b.Text, () => ((IButtonController)b).SendClicked(), null);
                    return;
                case IButtonController bc when e is VisualElement v:
                    if (v.IsEnabled) Add(sb, depth, "button", TextsOf(e), bc.SendClicked, null);
                    return;
                case ListView lv:
                    WalkList(lv, lv.ItemsSource, sb, depth, (item, index) =>
                    {
                        var template = lv.ItemTemplate is DataTemplateSelector sel ? sel.SelectTemplate(item, lv) : lv.ItemTemplate;
                        var cell = template?.CreateContent() as Cell ?? new TextCell { Text = item?.ToString() };
                        cell.BindingContext = item;
                        cell.Parent = lv;
                        return (cell as ViewCell)?.View ?? new Label { Text = (cell as TextCell)?.Text ?? item?.ToString() };
                    }, (item, index) => lv.NotifyRowTapped(index, null));
                    return;
                case ItemsView iv:
                    var selectable = iv as SelectableItemsView;
                    WalkList(iv, iv.ItemsSource, sb, depth, (item, index) =>
                    {
                        var template = iv.ItemTemplate is DataTemplateSelector sel ? sel.SelectTemplate(item, iv) : iv.ItemTemplate;
                        var view = template?.CreateContent() as View ?? new Label { Text = item?.ToString() };
                        view.BindingContext = item;
                        view.Parent = iv;
                        return view;
                    }, selectable == null ? null : (item, index) => selectable.SelectedItem = item);
                    return;
            }
            if (taps?.Count > 0)
            {
                // A tappable view that one button covers (a list row holding a button) passes the
                // touch to that button too, as on the device.
                var covering = ButtonsIn(e).ToList();
                Add(sb, depth, "tap", TextsOf(e), () =>
                {
                    taps.ForEach(g => g.SendTapped((View)e));
                    if (covering.Count == 1) covering[0].SendClicked();
                }, null);
                return;
            }
            foreach (var child in ((IElementController)e).LogicalChildren)
                Walk(child, sb, depth + (e is Page ? 0 : 1));
        }

        private static IEnumerable<IButtonController> ButtonsIn(Element e) =>
            ((IElementController)e).LogicalChildren.Where(c => c is not VisualElement v || (v.IsVisible && v.IsEnabled))
                .SelectMany(c => c is IButtonController b ? new[] { b } : ButtonsIn(c));

        private void WalkList(object list, IEnumerable source, StringBuilder sb, int depth, Func<object, int, View> make, Action<object, int> select)
        {
            if (source == null) return;
            var index = 0;
            foreach (var item in source)
            {
                var key = (list, item);
                if (!itemViews.TryGetValue(key, out var view)) itemViews[key] = view = make(item, index);
                var i = index;
                var start = Targets.Count;
                var text = TextsOf(view);
                // A row that is itself a button, or shows only one button, takes the touch as that button, as on the device.
                var covering = ButtonsIn(view).ToList();
                var rowButton = view as IButtonController ?? (covering.Count == 1 && TextsOf((Element)covering[0]) == text ? covering[0] : null);
                if (select != null) Add(sb, depth, "item", text, rowButton != null ? rowButton.SendClicked : () => select(item, i), null);
                else sb.Append(' ', depth * 2).AppendLine(text);
                var inner = new StringBuilder();
                // Buttons inside an item row are touchable too (the row may be one button or tappable itself).
                if (view is IButtonController || view.GestureRecognizers.OfType<TapGestureRecognizer>().Any()) Walk(view, inner, depth + 1);
                else foreach (var child in ((IElementController)view).LogicalChildren) Walk(child, inner, depth + 1);
                if (Targets.Count > start + (select != null ? 1 : 0)) sb.Append(inner);
                index++;
            }
        }

        /// <summary>Finds the target named by #number, or by its text (exact first, then a part of it).</summary>
        public Target Find(string what)
        {
            if (what.StartsWith("#") && int.TryParse(what.Substring(1), out var n)) return n >= 1 && n <= Targets.Count ? Targets[n - 1] : null;
            return Targets.LastOrDefault(t => t.Kind == "dialog" && string.Equals(t.Text, what, StringComparison.OrdinalIgnoreCase))
                ?? Targets.FirstOrDefault(t => string.Equals(t.Text, what, StringComparison.OrdinalIgnoreCase))
                ?? Targets.FirstOrDefault(t => t.Text.Split(" | ").Any(p => string.Equals(p, what, StringComparison.OrdinalIgnoreCase)))
                ?? Targets.FirstOrDefault(t => t.Text.Contains(what, StringComparison.OrdinalIgnoreCase));
        }
    }
}
