/*
 * Builds the order page's controls. A vertical stack holds a grid with three star rows in an
 * 11:81:10 ratio. The header row has back and confirm image buttons around a "Your Order" title.
 * The body row has the order-line list above the totals list and the note label. The footer row
 * has scrollable Note, Tip, Coupon and Redeem buttons beside Pay. Each named control is registered
 * in the page's name scope, gets its name as StyleId when it has none, and is stored in its field.
 * Each list gets its row template from a loader object that points back at this page.
 */
using System;
using Xamarin.Forms;
using Xamarin.Forms.Internals;
using Xamarin.Forms.Xaml;

namespace solvaRa.Views {
    [global::Xamarin.Forms.Xaml.XamlFilePathAttribute("Views\\PageOrderDetail.xaml")]
    public partial class PageOrderDetail : global::Xamarin.Forms.ContentPage {
        /// <summary>
        /// Either build path below fills these fields; the constructor uses them right after
        /// InitializeComponent, so they are null until it has run.
        /// </summary>
        private myUserControlImageButton imgBtnGoBack;
        private myUserControlImageButton imgBtnConfirm;
        private StackLayout sLDeliveryAddress;
        private Button btnDeliveryAddress;
        private StackLayout sLTableInfo;
        private Label lblTableInfoAndGuestNo;
        private ListView lvOrderDetailDisplay;
        private ListView lvOrderTotalDisplay;
        private Label lblNote;
        private Button btnNote;
        private Button btnTip;
        private Button btnCoupon;
        private Button btnUseRewardForRedeem;
        private Button btnPayWCreditCard;

        // Loads the page from the XAML a resource loader provides in place of the page built below.
        private void __InitComponentRuntime() {
            // LoadFromXaml builds the tree and fills the name scope first, and each FindByName
            // lookup below then finds only a control whose x:Name matches its string.
            this.LoadFromXaml(typeof(PageOrderDetail));
            imgBtnGoBack = this.FindByName<myUserControlImageButton>("imgBtnGoBack");
            imgBtnConfirm = this.FindByName<myUserControlImageButton>("imgBtnConfirm");
            sLDeliveryAddress = this.FindByName<StackLayout>("sLDeliveryAddress");
            btnDeliveryAddress = this.FindByName<Button>("btnDeliveryAddress");
            sLTableInfo = this.FindByName<StackLayout>("sLTableInfo");
            lblTableInfoAndGuestNo = this.FindByName<Label>("lblTableInfoAndGuestNo");
            lvOrderDetailDisplay = this.FindByName<ListView>("lvOrderDetailDisplay");
            lvOrderTotalDisplay = this.FindByName<ListView>("lvOrderTotalDisplay");
            lblNote = this.FindByName<Label>("lblNote");
            btnNote = this.FindByName<Button>("btnNote");
            btnTip = this.FindByName<Button>("btnTip");
            btnCoupon = this.FindByName<Button>("btnCoupon");
            btnUseRewardForRedeem = this.FindByName<Button>("btnUseRewardForRedeem");
            btnPayWCreditCard = this.FindByName<Button>("btnPayWCreditCard");
        }

        /// <summary>
        /// Tries the resource loader and then the XAML file provider, and loads XAML at runtime if
        /// either can supply it. Only when neither can does it build the tree in code, ending by
        /// setting the outer stack as the page's Content.
        /// </summary>
        [global::System.CodeDom.Compiler.GeneratedCodeAttribute("Xamarin.Forms.Build.Tasks.XamlG", "2.0.0.0")]
        private void InitializeComponent() {
            if (global::Xamarin.Forms.Internals.ResourceLoader.IsEnabled) {
                var resourceLoadingQuery = new global::Xamarin.Forms.Internals.ResourceLoader.ResourceLoadingQuery {
                    AssemblyName = typeof(global::solvaRa.Views.PageOrderDetail).Assembly.GetName(),
                    ResourcePath = "Views/PageOrderDetail.xaml",
                    Instance = this
                };
                if (global::Xamarin.Forms.Internals.ResourceLoader.CanProvideContentFor(resourceLoadingQuery)) {
                    __InitComponentRuntime();
                    return;
                }
            }
            if (global::Xamarin.Forms.Xaml.Internals.XamlLoader.XamlFileProvider != null && global::Xamarin.Forms.Xaml.Internals.XamlLoader.XamlFileProvider(GetType()) != null) {
                __InitComponentRuntime();
                return;
            }

            INameScope nameScope = NameScope.GetNameScope(this) ?? new NameScope();
            NameScope.SetNameScope(this, nameScope);

            void RegisterName(string name, Element element)
            {
                nameScope.RegisterName(name, element);
                if (element.StyleId == null)
                    element.StyleId = name;
            }

            // Page root
            var stackLayout = new StackLayout();
            stackLayout.Orientation = StackOrientation.Vertical;
            stackLayout.VerticalOptions = LayoutOptions.FillAndExpand;
            stackLayout.HorizontalOptions = LayoutOptions.FillAndExpand;
            stackLayout.Spacing = 0;

            var gridPage = new Grid();
            gridPage.VerticalOptions = LayoutOptions.FillAndExpand;
            gridPage.HorizontalOptions = LayoutOptions.FillAndExpand;
            gridPage.RowDefinitions.Add(new RowDefinition { Height = new GridLength(11, GridUnitType.Star) });
            gridPage.RowDefinitions.Add(new RowDefinition { Height = new GridLength(81, GridUnitType.Star) });
            gridPage.RowDefinitions.Add(new RowDefinition { Height = new GridLength(10, GridUnitType.Star) });

            // Header
            var gridHeader = new Grid();
            Grid.SetRow(gridHeader, 0);
            gridHeader.HorizontalOptions = LayoutOptions.FillAndExpand;
            for (int i = 0; i < 5; i++)
                gridHeader.ColumnDefinitions.Add(new ColumnDefinition { Width = new GridLength(20, GridUnitType.Star) });

            imgBtnGoBack = new myUserControlImageButton();
            RegisterName("imgBtnGoBack", imgBtnGoBack);
            Grid.SetColumn(imgBtnGoBack, 0);
            imgBtnGoBack.HorizontalOptions = LayoutOptions.Fill;
            imgBtnGoBack.VerticalOptions = LayoutOptions.Fill;
            gridHeader.Children.Add(imgBtnGoBack);

            var stackLayoutOrder = new StackLayout();
            Grid.SetColumn(stackLayoutOrder, 1);
            Grid.SetColumnSpan(stackLayoutOrder, 3);
            stackLayoutOrder.HorizontalOptions = LayoutOptions.FillAndExpand;

            var lblOrder = new Label();
            lblOrder.Text = "Your Order";
            lblOrder.FontSize = Device.GetNamedSize(NamedSize.Title, lblOrder);
            lblOrder.VerticalOptions = LayoutOptions.CenterAndExpand;
            lblOrder.HorizontalOptions = LayoutOptions.FillAndExpand;
            lblOrder.HorizontalTextAlignment = TextAlignment.Center;
            stackLayoutOrder.Children.Add(lblOrder);
            gridHeader.Children.Add(stackLayoutOrder);

            imgBtnConfirm = new myUserControlImageButton();
            RegisterName("imgBtnConfirm", imgBtnConfirm);
            Grid.SetColumn(imgBtnConfirm, 4);
            imgBtnConfirm.HorizontalOptions = LayoutOptions.Fill;
            imgBtnConfirm.VerticalOptions = LayoutOptions.Fill;
            gridHeader.Children.Add(imgBtnConfirm);

            gridPage.Children.Add(gridHeader);

            // Body
            var gridBody = new Grid();
            Grid.SetRow(gridBody, 1);
            gridBody.HorizontalOptions = LayoutOptions.FillAndExpand;
            gridBody.VerticalOptions = LayoutOptions.FillAndExpand;
            gridBody.SetDynamicResource(VisualElement.BackgroundColorProperty, "contentBackgroundColor");
            gridBody.RowDefinitions.Add(new RowDefinition { Height = new GridLength(52, GridUnitType.Star) });
            gridBody.RowDefinitions.Add(new RowDefinition { Height = new GridLength(29, GridUnitType.Star) });

            var gridOrderDetail = new Grid();
            Grid.SetRow(gridOrderDetail, 0);
            gridOrderDetail.HorizontalOptions = LayoutOptions.FillAndExpand;

            var stackLayoutOrderDetail = new StackLayout();
            stackLayoutOrderDetail.IsVisible = true;
            stackLayoutOrderDetail.Spacing = 0;

            sLDeliveryAddress = new StackLayout();
            RegisterName("sLDeliveryAddress", sLDeliveryAddress);
            sLDeliveryAddress.HorizontalOptions = LayoutOptions.FillAndExpand;
            sLDeliveryAddress.Spacing = 0;

            var label = new Label();
            label.Text = "Delivery Address";
            label.HorizontalOptions = LayoutOptions.FillAndExpand;
            label.HorizontalTextAlignment = TextAlignment.Center;
            sLDeliveryAddress.Children.Add(label);

            btnDeliveryAddress = new Button();
            RegisterName("btnDeliveryAddress", btnDeliveryAddress);
            btnDeliveryAddress.HeightRequest = 40;
            btnDeliveryAddress.Text = "";
            btnDeliveryAddress.HorizontalOptions = LayoutOptions.FillAndExpand;
            btnDeliveryAddress.Style = (Style)Application.Current.Resources["primaryButtonStyle"];
            sLDeliveryAddress.Children.Add(btnDeliveryAddress);
            stackLayoutOrderDetail.Children.Add(sLDeliveryAddress);

            sLTableInfo = new StackLayout();
            RegisterName("sLTableInfo", sLTableInfo);
            sLTableInfo.IsVisible = false;

            lblTableInfoAndGuestNo = new Label();
            RegisterName("lblTableInfoAndGuestNo", lblTableInfoAndGuestNo);
            lblTableInfoAndGuestNo.Text = "######";
            lblTableInfoAndGuestNo.FontSize = Device.GetNamedSize(NamedSize.Subtitle, lblTableInfoAndGuestNo);
            lblTableInfoAndGuestNo.TextColor = (Color)Application.Current.Resources["importantColor"];
            lblTableInfoAndGuestNo.HorizontalOptions = LayoutOptions.FillAndExpand;
            lblTableInfoAndGuestNo.HorizontalTextAlignment = TextAlignment.Center;
            sLTableInfo.Children.Add(lblTableInfoAndGuestNo);
            stackLayoutOrderDetail.Children.Add(sLTableInfo);

            var frame = new Frame();
            frame.Margin = new Thickness(10);
            frame.CornerRadius = 10;

            lvOrderDetailDisplay = new ListView();
            RegisterName("lvOrderDetailDisplay", lvOrderDetailDisplay);
            lvOrderDetailDisplay.IsVisible = true;
            lvOrderDetailDisplay.HasUnevenRows = true;
            lvOrderDetailDisplay.VerticalOptions = LayoutOptions.FillAndExpand;
            lvOrderDetailDisplay.HorizontalOptions = LayoutOptions.FillAndExpand;
            lvOrderDetailDisplay.SeparatorVisibility = SeparatorVisibility.None;

            var orderDetailTemplateLoader = new OrderDetailTemplateLoader { root = this };
            var dataTemplate = new DataTemplate(orderDetailTemplateLoader.LoadDataTemplate);
            orderDetailTemplateLoader.parentValues = new object[] { dataTemplate, lvOrderDetailDisplay, frame, stackLayoutOrderDetail, gridOrderDetail, gridBody, gridPage, stackLayout, this };
            lvOrderDetailDisplay.ItemTemplate = dataTemplate;

            frame.Content = lvOrderDetailDisplay;
            stackLayoutOrderDetail.Children.Add(frame);
            gridOrderDetail.Children.Add(stackLayoutOrderDetail);
            gridBody.Children.Add(gridOrderDetail);

            var gridOrderTotal = new Grid();
            Grid.SetRow(gridOrderTotal, 1);
            gridOrderTotal.HorizontalOptions = LayoutOptions.FillAndExpand;

            var stackLayoutOrderTotal = new StackLayout();
            stackLayoutOrderTotal.HorizontalOptions = LayoutOptions.FillAndExpand;

            var frame1 = new Frame();
            frame1.Margin = new Thickness(10);
            frame1.CornerRadius = 10;

            lvOrderTotalDisplay = new ListView();
            RegisterName("lvOrderTotalDisplay", lvOrderTotalDisplay);
            lvOrderTotalDisplay.HasUnevenRows = true;
            lvOrderTotalDisplay.SeparatorVisibility = SeparatorVisibility.None;
            Grid.SetColumn(lvOrderTotalDisplay, 0);
            lvOrderTotalDisplay.HorizontalOptions = LayoutOptions.FillAndExpand;

            var orderTotalTemplateLoader = new OrderTotalTemplateLoader { root = this };
            var dataTemplate1 = new DataTemplate(orderTotalTemplateLoader.LoadDataTemplate);
            orderTotalTemplateLoader.parentValues = new object[] { dataTemplate1, lvOrderTotalDisplay, frame1, stackLayoutOrderTotal, gridOrderTotal, gridBody, gridPage, stackLayout, this };
            lvOrderTotalDisplay.ItemTemplate = dataTemplate1;

            frame1.Content = lvOrderTotalDisplay;
            stackLayoutOrderTotal.Children.Add(frame1);

            lblNote = new Label();
            RegisterName("lblNote", lblNote);
            lblNote.Text = "";
            lblNote.HorizontalOptions = LayoutOptions.FillAndExpand;
            lblNote.HorizontalTextAlignment = TextAlignment.Center;
            lblNote.IsVisible = false;
            lblNote.SetDynamicResource(Label.TextColorProperty, "importantColor");
            stackLayoutOrderTotal.Children.Add(lblNote);

            gridOrderTotal.Children.Add(stackLayoutOrderTotal);
            gridBody.Children.Add(gridOrderTotal);
            gridPage.Children.Add(gridBody);

            // Buttons
            var gridButtons = new Grid();
            Grid.SetRow(gridButtons, 2);
            gridButtons.HorizontalOptions = LayoutOptions.FillAndExpand;

            var stackLayoutButtons = new StackLayout();
            stackLayoutButtons.Padding = new Thickness(4);
            stackLayoutButtons.VerticalOptions = LayoutOptions.Fill;
            stackLayoutButtons.HorizontalOptions = LayoutOptions.FillAndExpand;
            stackLayoutButtons.Orientation = StackOrientation.Horizontal;

            var scrollViewButtons = new ScrollView();
            scrollViewButtons.Orientation = ScrollOrientation.Horizontal;
            scrollViewButtons.HorizontalOptions = LayoutOptions.FillAndExpand;
            scrollViewButtons.VerticalOptions = LayoutOptions.FillAndExpand;

            var stackLayoutOptionButtons = new StackLayout();
            stackLayoutOptionButtons.VerticalOptions = LayoutOptions.Fill;
            stackLayoutOptionButtons.HorizontalOptions = LayoutOptions.FillAndExpand;
            stackLayoutOptionButtons.Orientation = StackOrientation.Horizontal;

            btnNote = new Button();
            RegisterName("btnNote", btnNote);
            btnNote.Text = "Note";
            btnNote.VerticalOptions = LayoutOptions.Fill;
            btnNote.HorizontalOptions = LayoutOptions.FillAndExpand;
            stackLayoutOptionButtons.Children.Add(btnNote);

            btnTip = new Button();
            RegisterName("btnTip", btnTip);
            btnTip.Text = "Tip";
            btnTip.IsVisible = false;
            btnTip.VerticalOptions = LayoutOptions.Fill;
            btnTip.HorizontalOptions = LayoutOptions.FillAndExpand;
            stackLayoutOptionButtons.Children.Add(btnTip);

            btnCoupon = new Button();
            RegisterName("btnCoupon", btnCoupon);
            btnCoupon.Text = "Coupon";
            btnCoupon.IsVisible = false;
            btnCoupon.VerticalOptions = LayoutOptions.Fill;
            btnCoupon.HorizontalOptions = LayoutOptions.FillAndExpand;
            stackLayoutOptionButtons.Children.Add(btnCoupon);

            btnUseRewardForRedeem = new Button();
            RegisterName("btnUseRewardForRedeem", btnUseRewardForRedeem);
            btnUseRewardForRedeem.Text = "Redeem";
            btnUseRewardForRedeem.IsVisible = false;
            btnUseRewardForRedeem.VerticalOptions = LayoutOptions.Fill;
            btnUseRewardForRedeem.HorizontalOptions = LayoutOptions.FillAndExpand;
            stackLayoutOptionButtons.Children.Add(btnUseRewardForRedeem);

            scrollViewButtons.Content = stackLayoutOptionButtons;
            stackLayoutButtons.Children.Add(scrollViewButtons);

            btnPayWCreditCard = new Button();
            RegisterName("btnPayWCreditCard", btnPayWCreditCard);
            btnPayWCreditCard.Clicked += new global::System.EventHandler(this.btnPayWCreditCard_Clicked);
            btnPayWCreditCard.Text = "Pay";
            btnPayWCreditCard.Style = (Style)Application.Current.Resources["primaryButtonStyle"];
            btnPayWCreditCard.VerticalOptions = LayoutOptions.Fill;
            btnPayWCreditCard.HorizontalOptions = LayoutOptions.FillAndExpand;
            stackLayoutButtons.Children.Add(btnPayWCreditCard);

            gridButtons.Children.Add(stackLayoutButtons);
            gridPage.Children.Add(gridButtons);
            stackLayout.Children.Add(gridPage);

            this.SetValue(global::Xamarin.Forms.ContentPage.ContentProperty, stackLayout);
        }
    }
}
