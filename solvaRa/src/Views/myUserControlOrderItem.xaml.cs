/*
 * A Xamarin.Forms view that shows one order dish and its sub-dishes in a list. Binding an
 * orderDish to ObjectItem stores it in static state and calls displayItemTodgOrderItem, which
 * formats the dish row into localItemDisplay and rebuilds the static listOrderSubItemDisplay from
 * the dish's sub-dishes. The bound instance then copies that static list into its own collection,
 * which feeds lvSubOrderItem. Because the dish, rows and colours are static, they are shared by
 * every instance, so building and copying must stay in that order.
 */
using System;
using System.Collections.ObjectModel;
using Xamarin.Forms;
using Xamarin.Forms.Xaml;
using velmeTia;
using solvaRa;

namespace solvaRa.Views
{
    [XamlCompilation(XamlCompilationOptions.Compile)]
    public partial class myUserControlOrderItem : ContentView
    {
        /// <summary>
        /// Static colours apply to every instance; with both text colours Black by default, sent
        /// and unsent rows look the same unless they are reassigned.
        /// </summary>
        public static Color dishSendKitchenColor = Color.Black;
        public static Color dishNotSendKitchenColor = Color.Black;
        public static Color dishBackgroundColor = Color.Gray;
        public static Color lastSelectColorForListView = Color.Orange;


        public string tempText = "";


        /// <summary>
        /// Shared scratch list that each rebuild clears and refills; instances copy from it rather
        /// than binding to it.
        /// </summary>
        public static ObservableCollection<itemDisplay> listOrderSubItemDisplay = new ObservableCollection<itemDisplay>();

        private ObservableCollection<itemDisplay> ctrlSubItemDisplay = new ObservableCollection<itemDisplay>();


        /// <summary>
        /// Holds the dish most recently bound to any instance, not necessarily this one.
        /// </summary>
        public static orderDish localOrderDish;
        static bool isStartCategory = false;
        static bool isShowDishSendTime = false;

        static itemDisplay localItemDisplay = null;


        public myUserControlOrderItem()
        {
            InitializeComponent();

            // The list view binds to this instance's own collection, so a later rebuild of the
            // static list for another control does not change it.
            lvSubOrderItem.ItemsSource = ctrlSubItemDisplay;
        }


        /// <summary>
        /// Declared with type object and default "" so an orderDish can be bound, even though the
        /// CLR wrapper is typed string.
        /// </summary>
        public static BindableProperty ObjectItemProperty = BindableProperty.Create(nameof(ObjectItem), typeof(object), typeof(myUserControlOrderItem), "", BindingMode.TwoWay, propertyChanged: ObjectItemPropertyChanged);


        public string ObjectItem
        {
            // Returns the ToString of whatever object was set, not the dish itself.
            get { return GetValue(ObjectItemProperty).ToString(); }
            set { SetValue(ObjectItemProperty, value); }

        }

        private static void ObjectItemPropertyChanged(BindableObject bindable, object oldValue, object newValue)
        {
            // A null value leaves the previous rows showing.
            if (newValue == null) return;
            var ctrl = (myUserControlOrderItem)bindable;

            // A value that is not an orderDish throws InvalidCastException here.
            localOrderDish = (orderDish)newValue;
            displayItemTodgOrderItem(false);
            // The copy must follow the rebuild at once, since the static list is overwritten on
            // the next bind.
            ctrl.ctrlSubItemDisplay.Clear();
            foreach (var item in listOrderSubItemDisplay)
                ctrl.ctrlSubItemDisplay.Add(item);

        }


        public static void displayItemTodgOrderItem(bool initIsSelectLastRow = false)
        {
            itemDisplay itE = new itemDisplay(null, "");
            try
            {
                Color redColor = Color.Black;
                isStartCategory = false;
                string l_saveCategory = "";
                string l_currentCategory = "";

                bool isFixPrice = false;
                isFixPrice = false;

                itE = new itemDisplay(null, "");
                itE.vText = velmeTia.takeOrderFunction.getOrderDishNameForPrint(localOrderDish, globalVariable.maskLang, ref isFixPrice, 0, false, false, false, false);
                // When shown, the send time and employee replace the dish name rather than being
                // added to it, e.g. " [T=14:05] [Add By: ...]" with a 24-hour time.
                if (isShowDishSendTime && localOrderDish.vStatus.ToString() == "Sent")

                    itE.vText = " [T=" + localOrderDish.vPrintTime.ToString("HH:mm") + "] [Add By: " + velmeTia.takeOrderFunction.getEmployeeName(localOrderDish.vAddBy, velmeTia.defineVariable.nameAction.firstAndInitalLastName) + "]";

                // A fixed-price dish priced at zero shows no quantity or price.
                if (isFixPrice == true && localOrderDish.vPrice == 0)
                {
                    itE.vStrQty = "";
                    itE.vStrPrice = "";

                }

                else
                {



                    itE.vStrQty = velmeTia.takeOrderFunction.getQuantityForDishPrint(localOrderDish.vQuantity, localOrderDish, globalVariable.maskLang, false);
                    itE.vStrPrice = velmeTia.takeOrderFunction.getPriceForDishPrint(localOrderDish);
                }
                itE.vOrderDishID = localOrderDish.vOrderDishID;
                l_currentCategory = localOrderDish.vCategory;
                if (string.IsNullOrEmpty(l_saveCategory)) l_saveCategory = localOrderDish.vCategory;
                if ((l_saveCategory != l_currentCategory))
                {

                    itemDisplay itSep = new itemDisplay(null, "");
                    itSep.vText = velmeTia.posCommonApi.strDup(20, velmeTia.defineVariable.restaurant.vSeperateDishLine);
                    itSep.vCategoryLineID = l_saveCategory;
                    
                    
                        itSep.vForegroundColorObject = dishNotSendKitchenColor;
                    itE.vID = velmeTia.posCommonApi.buildNewID("r", "");
                    l_saveCategory = l_currentCategory;


                }

                if (localOrderDish.vStatus.ToString() == "Sent")
                    itE.vForegroundColorObject = dishSendKitchenColor;
                else
                    itE.vForegroundColorObject = dishNotSendKitchenColor;
                itE.vObjItem = localOrderDish;
                // This overwrites any ID set in the category branch, so the row's ID is always the
                // order dish ID.
                itE.vID = localOrderDish.vOrderDishID;

                if (!(string.IsNullOrEmpty(l_saveCategory)))
                {
                    itemDisplay itSep = new itemDisplay(null, "");
                    itSep.vText = velmeTia.posCommonApi.strDup(20, velmeTia.defineVariable.restaurant.vSeperateDishLine);
                    itSep.vCategoryLineID = l_saveCategory;
                    itSep.vForegroundColorObject = dishNotSendKitchenColor;

                    l_saveCategory = "";
                    l_currentCategory = "";


                }




            }

            catch (Exception e)
            {
            }
            

            // Any exception above is swallowed, and whatever row was built up to that point is
            // still stored.
            localItemDisplay = itE;
            listOrderSubItemDisplay.Clear();
            // This loop runs outside the try, so a null dish or sub-dish collection throws to the
            // caller.
            foreach (var item2 in localOrderDish.vSubDish)
            {
                itE = new itemDisplay(null, "");

                itE.vStrQty = "";
                itE.vText = velmeTia.takeOrderFunction.getSubDishQtAndNameForPrint(item2, globalVariable.maskLang, true, 0);
                itE.vStrPrice = velmeTia.takeOrderFunction.getStringForPrice(item2.vPrice);
                itE.vOrderSubDishID = item2.vOrderSubDishID;
                itE.vOrderDishID = item2.vOrderDishID;
                itE.vID = item2.vOrderSubDishID;

                // Sub-dish colour follows the parent dish's status, not the sub-dish's own.
                if (localOrderDish.vStatus.ToString() == "Sent")
                    itE.vForegroundColorObject = dishSendKitchenColor;
                else
                    itE.vForegroundColorObject = dishNotSendKitchenColor;
                itE.vObjItem = item2;
                listOrderSubItemDisplay.Add(itE);
                // Each displayed sub-dish has its selection flag reset when the list is rebuilt.
                item2.vIsDisplaySelect = false;
                

            }


        }
    }
}
