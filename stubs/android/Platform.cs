// Stands in for Xamarin.Forms.Platform.Android's platform: what the renderers do for the app's pages. Each element added is marked
// platform-enabled (so DisplayAlert and navigation complete), the Shell's current page is made when shown, and alerts, action sheets
// and prompts wait as dialogs on the phone's screen until answered.
using System;
using System.Collections.Generic;
using System.Linq;
using Xamarin.Forms.Internals;

namespace Xamarin.Forms.Platform.Android
{
    public sealed class Platform
    {
        readonly List<PlatformDialog> dialogs = new List<PlatformDialog>();

        Platform(Application initApplication, global::Android.App.Activity initActivity)
        {
            Application = initApplication;
            Activity = initActivity;
        }

        public static Platform Current { get; private set; }

        public Application Application { get; }

        public global::Android.App.Activity Activity { get; }

        // The dialog on top of the page, if one waits for an answer.
        public PlatformDialog Dialog => dialogs.FirstOrDefault();

        public Page ShownPage => VisiblePage(Application.MainPage.Navigation.ModalStack.LastOrDefault() ?? Application.MainPage);

        internal static Platform Show(Application application, global::Android.App.Activity activity)
        {
            if (Current != null)
            {
                MessagingCenter.Unsubscribe<Page, AlertArguments>(Current, Page.AlertSignalName);
                MessagingCenter.Unsubscribe<Page, ActionSheetArguments>(Current, Page.ActionSheetSignalName);
                MessagingCenter.Unsubscribe<Page, PromptArguments>(Current, Page.PromptSignalName);
            }
            Platform platform = new Platform(application, activity);
            Current = platform;
            MessagingCenter.Subscribe<Page, AlertArguments>(platform, Page.AlertSignalName, (sender, arguments) => platform.dialogs.Add(new PlatformDialog(
                arguments.Title, arguments.Message, new[] { arguments.Accept, arguments.Cancel }, null, null,
                (button, text) => platform.Answered(() => arguments.SetResult(button != null && button == arguments.Accept)))));
            MessagingCenter.Subscribe<Page, ActionSheetArguments>(platform, Page.ActionSheetSignalName, (sender, arguments) => platform.dialogs.Add(new PlatformDialog(
                arguments.Title, null, new[] { arguments.Destruction }.Concat(arguments.Buttons).Concat(new[] { arguments.Cancel }), null, null,
                (button, text) => platform.Answered(() => arguments.SetResult(button ?? arguments.Cancel)))));
            MessagingCenter.Subscribe<Page, PromptArguments>(platform, Page.PromptSignalName, (sender, arguments) => platform.dialogs.Add(new PlatformDialog(
                arguments.Title, arguments.Message, new[] { arguments.Accept, arguments.Cancel }, arguments.Placeholder ?? "", arguments.InitialValue,
                (button, text) => platform.Answered(() => arguments.SetResult(button != null && button == arguments.Accept ? text : null)))));
            application.DescendantAdded += (sender, e) => EnableElement(e.Element);
            application.ModalPushing += (sender, e) =>
            {
                EnableElement(e.Modal);
                e.Modal.DescendantAdded += (modalSender, modalEvent) => EnableElement(modalEvent.Element);
                // The page a modal page covers disappears, and appears again when the modal page is gone, as Android's platform has it.
                platform.ShownPage.SendDisappearing();
            };
            application.ModalPopped += (sender, e) => platform.ShownPage.SendAppearing();
            EnableElement(application.MainPage);
            if (application.MainPage is Shell shell)
            {
                shell.PropertyChanged += (sender, e) =>
                {
                    if (e.PropertyName == nameof(Shell.CurrentState))
                    {
                        MakeShellPage(shell);
                    }
                };
                MakeShellPage(shell);
            }
            application.MainPage.SendAppearing();
            return platform;
        }

        // Back goes to the dialog first (closing it unanswered), then to the top modal page (closed unless it takes back itself),
        // then to the main page; false when nothing took it.
        internal bool SendBackButtonPressed()
        {
            if (Dialog != null)
            {
                Dialog.Answer(null);
                return true;
            }
            Page modalPage = Application.MainPage.Navigation.ModalStack.LastOrDefault();
            if (modalPage != null)
            {
                if (!modalPage.SendBackButtonPressed())
                {
                    Application.MainPage.Navigation.PopModalAsync();
                }
                return true;
            }
            return Application.MainPage.SendBackButtonPressed();
        }

        void Answered(Action setResult)
        {
            dialogs.RemoveAt(0);
            setResult();
        }

        static void MakeShellPage(Shell shell)
        {
            if (shell.CurrentItem?.CurrentItem?.CurrentItem is IShellContentController content)
            {
                content.GetOrCreateContent();
            }
        }

        static void EnableElement(Element element)
        {
            if (element is VisualElement visualElement)
            {
                visualElement.IsPlatformEnabled = true;
            }
            foreach (Element child in ((IElementController)element).LogicalChildren)
            {
                EnableElement(child);
            }
        }

        static Page VisiblePage(Page page)
        {
            switch (page)
            {
                case Shell shell:
                    return shell.CurrentPage != null ? VisiblePage(shell.CurrentPage) : shell;
                case NavigationPage navigationPage:
                    return VisiblePage(navigationPage.CurrentPage);
                case TabbedPage tabbedPage:
                    return VisiblePage(tabbedPage.CurrentPage);
                case FlyoutPage flyoutPage:
                    return VisiblePage(flyoutPage.Detail);
                default:
                    return page;
            }
        }
    }

    // An alert, action sheet or prompt on the phone's screen: its buttons (in the order shown) and, for a prompt, its placeholder and
    // the text typed in.
    public sealed class PlatformDialog
    {
        readonly Action<string, string> answer;

        internal PlatformDialog(string initTitle, string initMessage, IEnumerable<string> initButtons, string initPlaceholder, string initText, Action<string, string> initAnswer)
        {
            Title = initTitle;
            Message = initMessage;
            Buttons = initButtons.Where(button => button != null).ToList();
            Placeholder = initPlaceholder;
            Text = initText ?? "";
            answer = initAnswer;
        }

        public string Title { get; }

        public string Message { get; }

        public IReadOnlyList<string> Buttons { get; }

        // Null for a dialog that takes no text.
        public string Placeholder { get; }

        public string Text { get; set; }

        // Presses the button (null: closes the dialog without one).
        public void Answer(string button)
        {
            if (button != null && !Buttons.Contains(button))
            {
                throw new ArgumentException("The dialog has no button " + button);
            }
            answer(button, Text);
        }
    }
}
