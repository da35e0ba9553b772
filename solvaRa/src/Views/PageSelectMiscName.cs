/*
 * Shows misc entries of one type in a two-column grid and writes the tapped entry's first name
 * onto the current order. OnAppearing reads the type and title from BindingContext, loads the
 * entries from posWcf, then clears BindingContext. Tapping an entry runs takeItemAction. That
 * method picks the order setter that matches the stored type, then moves on to choosing items.
 */
using System;
using System.Collections.ObjectModel;
using System.Threading.Tasks;

using Xamarin.Forms;
using Xamarin.Forms.PlatformConfiguration.iOSSpecific;
using Xamarin.Forms.Xaml;

namespace solvaRa.Views
{
	[XamlCompilation(XamlCompilationOptions.Compile)]
	public partial class PageSelectMiscName : ContentPage
	{
		public itemDisplay localGoBackImgButton = new itemDisplay();
		public ObservableCollection<itemDisplay> listItemDisplay = new ObservableCollection<itemDisplay>();

		/// <summary>
		/// Stays -1 until OnAppearing reads a binding context. While it is -1, takeItemAction
		/// matches no branch and only navigates.
		/// </summary>
		private int localType = -1;
		private velmeTia.misc localReturnMisc = new velmeTia.misc();

		public PageSelectMiscName()
		{
			globalVariable.setPageSetting(this);
			InitializeComponent();
			On<Xamarin.Forms.PlatformConfiguration.iOS>().SetUseSafeArea(true);
			imgBtnGoBack.itemClick += ImgBtnGoBack_itemClick;

			gvItem.ItemsSource = listItemDisplay;
			gvItem.ItemsLayout = new GridItemsLayout(2, ItemsLayoutOrientation.Vertical);
			gvItem.SelectionChanged += GvItem_SelectionChanged;
		}

		private async void ImgBtnGoBack_itemClick(object sender, EventArgs e)
		{
			await goBackButton();
		}


		private async Task goBackButton()
		{
			// Disabled while the pop is awaited, so a second tap cannot start another pop.
			imgBtnGoBack.IsEnabled = false;
			await this.Navigation.PopAsync();
			imgBtnGoBack.IsEnabled = true;
		}

		private async void GvItem_SelectionChanged(object sender, SelectionChangedEventArgs e)
		{
			if (gvItem.SelectedItem != null)
			{
				var selectedItem = (itemDisplay)gvItem.SelectedItem;
				await takeItemAction(selectedItem.vObjItem);
				// Clearing the selection raises SelectionChanged again, and the null check above
				// skips it. It also lets the same entry be tapped again later.
				gvItem.SelectedItem = null;
			}
		}


		private async Task takeItemAction(object initObject)
		{
			velmeTia.misc selectedMisc = (velmeTia.misc)initObject;
			if (localType == (int)passDataBindingContext.PassDataType.InputPickupOptional1)
			{
				globalVariable.currentOrder.setPickupOptional1(selectedMisc.vName[0]);
			}
			else if (localType == (int)passDataBindingContext.PassDataType.InputDeliveryOptional1)
			{
				globalVariable.currentOrder.setDeliveryOptional1(selectedMisc.vName[0]);
			}
			else if (localType == (int)passDataBindingContext.PassDataType.InputStayOptional1)
			{
				globalVariable.currentOrder.setStayOptional1(selectedMisc.vName[0]);
			}
			// Runs for every type, including ones that match no branch above.
			await globalVariable.gotoPageChooseItem();
		}


		protected override async void OnAppearing()
		{
			base.OnAppearing();
			Shell.SetTabBarIsVisible(this, false);

			if (this.BindingContext != null)
			{
				var tmpData = (passDataBindingContext)this.BindingContext;
				localType = tmpData.type;
				lblTitle.Text = tmpData.title;
				await loadData();
				// With BindingContext cleared, later OnAppearing calls keep the loaded list and do
				// not fetch it again.
				this.BindingContext = null;
			}
		}


		private async Task loadData()
		{
			initialLayout();
			await loadItem();
		}

		private async Task loadItem()
		{
			loadProgressItem.IsRunning = true;
			loadProgressItem.IsVisible = true;

			// Cleared first so that a repeated load replaces the entries instead of appending to
			// them.
			listItemDisplay.Clear();
			var tmpListAllItem = await globalVariable.posWcf.getAllMisc(localType);
			foreach (var p in tmpListAllItem)
			{
				listItemDisplay.Add(new itemDisplay(p, 90, 90, "", 90, 90, false, null, "logo.png"));
			}

			loadProgressItem.IsRunning = false;
			loadProgressItem.IsVisible = false;
		}


		private void initialLayout()
		{
			localGoBackImgButton.vText = "Go Back";
			localGoBackImgButton.vIsShowText = velmeTia.defineVariable.restaurant.vClientMobileSystemButtonIsShowText;
			localGoBackImgButton.vUrlImage = "goBack.png";
			imgBtnGoBack.setData(localGoBackImgButton);
		}
	}
}
