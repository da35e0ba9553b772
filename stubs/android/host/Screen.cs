// Stands in for the phone's screen: the page on show written as text (its title; each visible label, button, entry with its
// placeholder, list row; the tab bar; a dialog on top), each thing that takes a tap or typing numbered [N] for the user's commands.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using System.Runtime.CompilerServices;
using System.Text;
using Xamarin.Forms;
using Xamarin.Forms.Platform.Android;

namespace AndroidHost
{
    /// <summary>
    /// Builds a text snapshot of the shown page when it is constructed. It writes the text once and
    /// keeps, for each numbered [N], a tap action, a typing action or both, either of which may be
    /// null, so Tap, Type and Answer act on the page as it stood when the Screen was made. A
    /// waiting dialog replaces the page's content. Otherwise toolbar items come first, then the
    /// element tree depth first, then the Shell tab bar.
    /// </summary>
    public sealed class Screen
    {
        // The views made for a CollectionView's items, kept while the CollectionView lives, as its renderer keeps them.
        static readonly ConditionalWeakTable<CollectionView, Dictionary<object, View>> collectionViewItems = new ConditionalWeakTable<CollectionView, Dictionary<object, View>>();

        readonly Platform platform;
        readonly StringBuilder text = new StringBuilder();
        readonly List<(Action tap, Action<string> type)> items = new List<(Action tap, Action<string> type)>();

        public Screen(Platform initPlatform)
        {
            platform = initPlatform;
            Page page = platform.ShownPage;
            text.AppendLine("== " + (string.IsNullOrEmpty(page.Title) ? page.GetType().Name : page.Title) + " ==");
            if (platform.Dialog != null)
            {
                WriteDialog(platform.Dialog);
                return;
            }
            foreach (ToolbarItem toolbarItem in page.ToolbarItems)
            {
                WriteItem(0, "toolbar: " + toolbarItem.Text, () => ((IMenuItemController)toolbarItem).Activate(), null);
            }
            Write(page, 0);
            WriteTabs(page);
        }

        public string Text => text.ToString();

        public override string ToString() => Text;

        public void Tap(int number)
        {
            (GetItem(number).tap ?? throw new CommandException("[" + number + "] takes no tap"))();
        }

        public void Type(int number, string value)
        {
            (GetItem(number).type ?? throw new CommandException("[" + number + "] takes no typing"))(value);
        }

        // Presses the dialog's button named so.
        public void Answer(string button)
        {
            PlatformDialog dialog = platform.Dialog ?? throw new CommandException("No dialog is shown");
            if (!dialog.Buttons.Contains(button))
            {
                throw new CommandException("The dialog has no button " + button);
            }
            dialog.Answer(button);
        }

        (Action tap, Action<string> type) GetItem(int number)
        {
            if (number < 1 || number > items.Count)
            {
                throw new CommandException("No [" + number + "] on the screen");
            }
            // Items are numbered from 1 in the order they were written, so [1] is items[0].
            return items[number - 1];
        }

        void WriteDialog(PlatformDialog dialog)
        {
            text.AppendLine("-- " + dialog.Title + " --");
            if (!string.IsNullOrEmpty(dialog.Message))
            {
                text.AppendLine(dialog.Message);
            }
            if (dialog.Placeholder != null)
            {
                WriteItem(0, "entry (" + dialog.Placeholder + "): " + dialog.Text, null, value => dialog.Text = value);
            }
            foreach (string button in dialog.Buttons)
            {
                WriteItem(0, "button: " + button, () => dialog.Answer(button), null);
            }
        }

        void WriteTabs(Page page)
        {
            if (!(platform.Application.MainPage is Shell shell) || platform.Application.MainPage.Navigation.ModalStack.Count > 0
                || shell.CurrentItem == null || !Shell.GetTabBarIsVisible(page))
            {
                return;
            }
            ShellItem shellItem = shell.CurrentItem;
            foreach (ShellSection section in shellItem.Items)
            {
                WriteItem(0, "tab: " + section.Title + (section == shellItem.CurrentItem ? " (shown)" : ""), () =>
                {
                    if (((IShellItemController)shellItem).ProposeSection(section))
                    {
                        shellItem.CurrentItem = section;
                    }
                }, null);
            }
        }

        void Write(Element element, int depth)
        {
            if (element is VisualElement visualElement && !visualElement.IsVisible)
            {
                return;
            }
            switch (element)
            {
                case View view when view.GestureRecognizers.OfType<TapGestureRecognizer>().Any():
                    WriteItem(depth, "tappable: " + TextOf(view), Enabled(view, () =>
                    {
                        foreach (TapGestureRecognizer recognizer in view.GestureRecognizers.OfType<TapGestureRecognizer>().ToList())
                        {
                            recognizer.SendTapped(view);
                        }
                    }), null);
                    return;
                case Label label:
                    string labelText = label.FormattedText?.ToString() ?? label.Text;
                    if (!string.IsNullOrEmpty(labelText))
                    {
                        WriteLine(depth, "label: " + labelText);
                    }
                    return;
                case Button button:
                    WriteItem(depth, "button: " + button.Text + Disabled(button), Enabled(button, button.SendClicked), null);
                    return;
                case ImageButton imageButton:
                    WriteItem(depth, "image button: " + SourceName(imageButton.Source) + Disabled(imageButton), Enabled(imageButton, ((IButtonController)imageButton).SendClicked), null);
                    return;
                case Entry entry:
                    // Typing sets the text and raises Completed at once, whereas on a device
                    // Completed waits for the keyboard's done key.
                    WriteItem(depth, "entry (" + entry.Placeholder + "): " + (entry.IsPassword ? new string('*', (entry.Text ?? "").Length) : entry.Text) + Disabled(entry), null, Enabled<string>(entry, value =>
                    {
                        entry.Text = value;
                        entry.SendCompleted();
                    }));
                    return;
                case Editor editor:
                    WriteItem(depth, "editor (" + editor.Placeholder + "): " + editor.Text + Disabled(editor), null, Enabled<string>(editor, value => editor.Text = value));
                    return;
                case SearchBar searchBar:
                    WriteItem(depth, "search (" + searchBar.Placeholder + "): " + searchBar.Text + Disabled(searchBar), null, Enabled<string>(searchBar, value =>
                    {
                        searchBar.Text = value;
                        searchBar.OnSearchButtonPressed();
                    }));
                    return;
                case Picker picker:
                    // The typed value picks an item by its text, or else is read as a 1-based
                    // number: with items A | B, typing B or 2 both select index 1.
                    WriteItem(depth, "picker (" + picker.Title + "): " + picker.SelectedItem + " [" + string.Join(" | ", picker.Items) + "]" + Disabled(picker), null,
                        Enabled<string>(picker, value => picker.SelectedIndex = picker.Items.IndexOf(value) >= 0 ? picker.Items.IndexOf(value) : int.Parse(value) - 1));
                    return;
                case Switch toggle:
                    WriteItem(depth, "switch: " + (toggle.IsToggled ? "on" : "off") + Disabled(toggle), Enabled(toggle, () => toggle.IsToggled = !toggle.IsToggled), null);
                    return;
                case CheckBox checkBox:
                    WriteItem(depth, "check box: " + (checkBox.IsChecked ? "checked" : "unchecked") + Disabled(checkBox), Enabled(checkBox, () => checkBox.IsChecked = !checkBox.IsChecked), null);
                    return;
                case DatePicker datePicker:
                    WriteItem(depth, "date: " + datePicker.Date.ToString(datePicker.Format) + Disabled(datePicker), null, Enabled<string>(datePicker, value => datePicker.Date = DateTime.Parse(value)));
                    return;
                case TimePicker timePicker:
                    WriteItem(depth, "time: " + DateTime.Today.Add(timePicker.Time).ToString(timePicker.Format) + Disabled(timePicker), null, Enabled<string>(timePicker, value => timePicker.Time = TimeSpan.Parse(value)));
                    return;
                case ActivityIndicator activityIndicator:
                    if (activityIndicator.IsRunning)
                    {
                        WriteLine(depth, "(busy)");
                    }
                    return;
                case ListView listView:
                    WriteListView(listView, depth);
                    return;
                case CollectionView collectionView:
                    WriteCollectionView(collectionView, depth);
                    return;
            }
            foreach (Element child in ((IElementController)element).LogicalChildren)
            {
                Write(child, depth);
            }
        }

        void WriteListView(ListView listView, int depth)
        {
            ITemplatedItemsList<Cell> cells = ((ITemplatedItemsView<Cell>)listView).TemplatedItems;
            for (int index = 0; index < cells.Count; index++)
            {
                Cell cell = cells[index];
                int rowIndex = index;
                WriteRow(cell is ViewCell viewCell ? viewCell.View : null, cell is TextCell textCell ? textCell.Text + " " + textCell.Detail : null,
                    () => listView.NotifyRowTapped(rowIndex, cell), depth);
            }
        }

        void WriteCollectionView(CollectionView collectionView, int depth)
        {
            Dictionary<object, View> itemViews = collectionViewItems.GetOrCreateValue(collectionView);
            foreach (object item in collectionView.ItemsSource ?? new object[0])
            {
                if (!itemViews.TryGetValue(item, out View itemView) && collectionView.ItemTemplate != null)
                {
                    DataTemplate template = collectionView.ItemTemplate is DataTemplateSelector selector ? selector.SelectTemplate(item, collectionView) : collectionView.ItemTemplate;
                    itemView = (View)template.CreateContent();
                    itemView.BindingContext = item;
                    itemView.Parent = collectionView;
                    itemViews[item] = itemView;
                }
                WriteRow(itemView, item?.ToString(), collectionView.SelectionMode == SelectionMode.None ? (Action)null : () =>
                {
                    if (collectionView.SelectionMode == SelectionMode.Single)
                    {
                        collectionView.SelectedItem = item;
                    }
                    else if (!collectionView.SelectedItems.Remove(item))
                    {
                        collectionView.SelectedItems.Add(item);
                    }
                }, depth);
            }
        }

        // A row is one tappable item, or, where it holds buttons, entries or tappable views of its own, those items under it.
        void WriteRow(View rowView, string rowText, Action tap, int depth)
        {
            if (rowView != null && !rowView.IsVisible)
            {
                return;
            }
            int itemCount = items.Count;
            StringBuilder rowLines = new StringBuilder();
            if (rowView != null)
            {
                // The row's view is written into an emptied buffer and the page text is then
                // restored, so the row's lines can be placed under "row:" or dropped in favour of
                // one item. The item numbers keep counting across the swap.
                StringBuilder pageText = new StringBuilder(text.ToString());
                text.Clear();
                Write(rowView, depth + 1);
                rowLines.Append(text);
                text.Clear();
                text.Append(pageText);
            }
            // If the row's view added items of its own, or the row takes no tap, its inner lines
            // are shown under "row:". Otherwise nothing inside was numbered, and the row collapses
            // into one tappable item.
            if (items.Count > itemCount || tap == null)
            {
                WriteLine(depth, "row:");
                text.Append(rowLines);
            }
            else
            {
                WriteItem(depth, "row: " + (rowView != null ? TextOf(rowView) : rowText), tap, null);
            }
        }

        void WriteItem(int depth, string line, Action tap, Action<string> type)
        {
            items.Add((tap, type));
            WriteLine(depth, "[" + items.Count + "] " + line);
        }

        void WriteLine(int depth, string line)
        {
            text.Append(' ', depth * 2).AppendLine(line);
        }

        static string Disabled(VisualElement element) => element.IsEnabled ? "" : " (disabled)";

        static Action Enabled(VisualElement element, Action action) => () =>
        {
            if (!IsEnabled(element))
            {
                throw new CommandException("It is disabled");
            }
            action();
        };

        static Action<T> Enabled<T>(VisualElement element, Action<T> action) => value => Enabled(element, () => action(value))();

        /// <summary>
        /// A view counts as enabled only if it and every ancestor are enabled, so a disabled layout
        /// disables all of its children.
        /// </summary>
        static bool IsEnabled(Element element) => element == null || ((!(element is VisualElement visualElement) || visualElement.IsEnabled) && IsEnabled(element.Parent));

        // The words a view shows: its visible labels' and buttons' texts, else its images' file names.
        static string TextOf(Element element)
        {
            List<string> words = new List<string>();
            List<string> images = new List<string>();
            CollectTexts(element, words, images);
            return words.Count > 0 ? string.Join(" | ", words) : string.Join(" | ", images);
        }

        static void CollectTexts(Element element, List<string> words, List<string> images)
        {
            if (element is VisualElement visualElement && !visualElement.IsVisible)
            {
                return;
            }
            string word = (element as Label)?.FormattedText?.ToString() ?? (element as Label)?.Text ?? (element as Button)?.Text;
            if (!string.IsNullOrEmpty(word))
            {
                words.Add(word);
            }
            if (element is Image image && image.Source != null)
            {
                images.Add(SourceName(image.Source));
            }
            foreach (Element child in ((IElementController)element).LogicalChildren)
            {
                CollectTexts(child, words, images);
            }
        }

        static string SourceName(ImageSource source) => (source as FileImageSource)?.File ?? (source as UriImageSource)?.Uri?.ToString() ?? source?.GetType().Name ?? "";
    }

    // A command that does not fit the screen (no such number, a disabled view, no dialog).
    public sealed class CommandException : Exception
    {
        public CommandException(string message) : base(message)
        {
        }
    }
}
