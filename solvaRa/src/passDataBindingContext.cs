using System.Collections.Generic;
using System.Collections.ObjectModel;
using velmeTia;
using solvaRa.Views;

namespace solvaRa
{
    // What a page hands to the page it opens through BindingContext, and what that page hands back.
    public class passDataBindingContext
    {
        // The optional name a page asks for, numbered as the misc list that holds its choices.
        public enum PassDataType
        {
            InputPickupOptional1 = (int)defineVariable.typeMisc.pickUpOption1,
            InputDeliveryOptional1 = (int)defineVariable.typeMisc.deliveryOption1,
            InputStayOptional1 = (int)defineVariable.typeMisc.stayOption1
        }

        public string title { get; set; }
        public int type { get; set; }
        public bool isShowConfirmButton { get; set; }
        public bool isPassword { get; set; }
        public bool isShowPercentage { get; set; }
        public int showSearchType { get; set; }
        public List<object> ListSelectItem { get; set; }
        public ObservableCollection<itemDisplay> ListItemDisplay { get; set; }
        public itemDisplay itemDisplayObj { get; set; }
        public myUserControlComboChoice myUserControlComboChoiceObj { get; set; }
    }
}
