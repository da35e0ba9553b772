/*
 * Lets the user pick a dine-in table for the current order. On first appearance it fetches the
 * store's table sections, lists them, and loads the first section's tables into a two-column grid.
 * Tapping a section, or a sub-section table, reloads the grid for that section. Tapping any other
 * table that is not a layout table stores its data and group on the shared current order and opens
 * a modal digit-input page for the number of guests. When that modal closes with a positive
 * number, the guest count is saved and navigation moves on to item selection.
 */
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using Xamarin.Forms;
using Xamarin.Forms.PlatformConfiguration;
using Xamarin.Forms.PlatformConfiguration.iOSSpecific;
using Page = Xamarin.Forms.Page;
using Xamarin.Forms.Xaml;
using Newtonsoft.Json;
using System.Threading.Tasks;
using velmeTia;
namespace solvaRa.Views
{
    [XamlCompilation(XamlCompilationOptions.Compile)]
    public partial class PageChooseTable : ContentPage
    {
        /// <summary>
        /// Display settings for the back button, filled in by initialLayout and handed to
        /// imgBtnGoBack.
        /// </summary>
        public itemDisplay localGoBackImgButton = new itemDisplay();
        /// <summary>
        /// Backs gvTable; loadTable clears and refills it, and the grid follows each change.
        /// </summary>
        public ObservableCollection<itemDisplay> listTableItemDisplay = new ObservableCollection<itemDisplay>();
        public ObservableCollection<itemDisplay> listTableSectionItemDisplay = new ObservableCollection<itemDisplay>();
        public PageChooseTable()
        {
            globalVariable.setPageSetting(this);
            InitializeComponent();
            this.On<iOS>().SetUseSafeArea(true);
            imgBtnGoBack.itemClick += ImgBtnGoBack_itemClick;
            gvTable.ItemsSource = listTableItemDisplay;
            // Tables are shown two per row, scrolling vertically.
            gvTable.ItemsLayout = new GridItemsLayout(2, ItemsLayoutOrientation.Vertical);
            gvTable.SelectionChanged += GvTable_SelectionChanged;

            gvTableSection.ItemsSource = listTableSectionItemDisplay;
            gvTableSection.SelectionChanged += GvTableSection_SelectionChanged;
        }


        /// <summary>
        /// Section taps take the same route as table taps through takeItemAction.
        /// </summary>
        private async void GvTableSection_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
            if (gvTableSection.SelectedItem != null)
            {
                itemDisplay selectedItem = (itemDisplay)gvTableSection.SelectedItem;

                await takeItemAction(selectedItem.vObjItem);

                // Clearing the selection lets the same section be tapped again; this raises
                // SelectionChanged once more, and the null check above ignores that call.
                gvTableSection.SelectedItem = null;
            }
        }
        private async void ImgBtnGoBack_itemClick(object sender, EventArgs e)
        {
            await goBackButton();
        }



        private async Task goBackButton()
        {
            // The button stays disabled while the pop is awaited, so repeated taps cannot pop
            // extra pages.
            imgBtnGoBack.IsEnabled = false;
            await Navigation.PopAsync();
            imgBtnGoBack.IsEnabled = true;
        }
        private async void GvTable_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
            if (gvTable.SelectedItem != null)
            {
                itemDisplay selectedItem = (itemDisplay)gvTable.SelectedItem;

                await takeItemAction(selectedItem.vObjItem);

                gvTable.SelectedItem = null;
            }
        }
        private async Task takeItemAction(object initObject)
        {
            // Both lists carry their model in vObjItem; an object of any other type is ignored.
            if (initObject is velmeTia.tableSection)
            {
                tableSection tablesection = (tableSection)initObject;
                await loadTable(tablesection.vSectionID);
            }
            else if (initObject is velmeTia.table)
            {
                table tableModel = (table)initObject;
                // A sub-section table works as a link: its vSection id is loaded into the grid
                // instead of being chosen. Layout tables fall through both branches and do
                // nothing.
                if (tableModel.vType == (int)defineVariable.tableType.subSection)
                {
                    await loadTable(tableModel.vSection);
                }
                else if (tableModel.vType != (int)defineVariable.tableType.layout)
                {
                    globalVariable.currentOrder.vTables = takeOrderFunction.buildTableData(tableModel);
                    globalVariable.currentOrder.vTableGroup = tableModel.vTableGroup;

                    await setGuestNo();
                }
            }
        }

        private async Task setGuestNo()
        {
            Page chooseItem = new PageInputStringDigit();
            passDataBindingContext passDataValue = new passDataBindingContext();
            passDataValue.title = "Please enter a number of people";
            passDataValue.isShowPercentage = false;
            passDataValue.showSearchType = 0;
            chooseItem.BindingContext = passDataValue;

            // The result is read when the modal disappears. An empty globleInputString means
            // nothing was entered, so the page stays where it is.
            chooseItem.Disappearing += async (sender2, e2) =>
            {
                if (globalVariable.globleInputString != "")
                {
                    // The text is parsed and rounded to whole people. For input "4" the value is
                    // 4, which is stored; zero or a negative value leaves the order unchanged.
                    double tempDouble = (int)posCommonApi.myMathRound(posCommonApi.Val(globalVariable.globleInputString), 0);

                    if (tempDouble > 0)
                    {
                        globalVariable.currentOrder.vGuestNo = (int)tempDouble;
                        // Waits half a second after the modal closes before moving to the item
                        // page.
                        await Task.Delay(500);

                        await globalVariable.gotoPageChooseItem();
                    }
                }
            };

            await Navigation.PushModalAsync(chooseItem);
        }
        protected override async void OnAppearing()
        {
            base.OnAppearing();
            Shell.SetTabBarIsVisible(this, false);
            // BindingContext serves as a one-shot flag: data loads only when a caller has set it,
            // and resetting it to null stops a reload each time this page reappears, such as after
            // the guest modal.
            if (this.BindingContext != null)
            {
                await loadData();
                this.BindingContext = null;
            }
        }

        private async Task loadData()
        {
            initialLayout();
            loadProgressTableSection.IsRunning = true;
            loadProgressTableSection.IsVisible = true;

            // Only "DineIn" sections for the current order's store are requested.
            List<tableSection> result = await globalVariable.posWcf.getAllTableSection("DineIn", globalVariable.currentOrder.vStoreID);

            listTableSectionItemDisplay.Clear();

            foreach (tableSection tempTableSection in result)
            {
                listTableSectionItemDisplay.Add(new itemDisplay(tempTableSection, 90, 90, "", 90, 90, false, null, "logo.png"));
            }

            // With no sections, no tables are requested and the table grid keeps whatever it held
            // before.
            if (result.Count != 0)
            {
                await loadTable(result[0].vSectionID);
            }

            loadProgressTableSection.IsRunning = false;
            loadProgressTableSection.IsVisible = false;
        }

        private async Task loadTable(string initSectionID)
        {
            loadProgressTableItem.IsRunning = true;
            loadProgressTableItem.IsVisible = true;

            // The grid is emptied before the request, so old tables disappear while new ones load.
            listTableItemDisplay.Clear();

            List<table> itemResult = await globalVariable.posWcf.getTableSetting(initSectionID, "DineIn");

            foreach (table tempTableSection in itemResult)
            {
                listTableItemDisplay.Add(new itemDisplay(tempTableSection, 90, 90, "", 90, 90, false, null, "logo.png"));
            }


            loadProgressTableItem.IsRunning = false;
            loadProgressTableItem.IsVisible = false;
        }

        private void initialLayout()
        {
            // The button's text is shown only if the restaurant setting
            // vClientMobileSystemButtonIsShowText allows it.
            localGoBackImgButton.vText = "Go Back";
            localGoBackImgButton.vIsShowText = defineVariable.restaurant.vClientMobileSystemButtonIsShowText;
            localGoBackImgButton.vUrlImage = "goBack.png";
            imgBtnGoBack.setData(localGoBackImgButton);
        }
    }
}
