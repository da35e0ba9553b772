/*
 * Defines itemDisplay, a general row model that wraps any domain object for list and grid
 * bindings, and DataGridColumnDisplay, which holds one grid column's settings. The main
 * itemDisplay constructor sets fixed layout defaults, then copies name, image and ID from the
 * menu, misc and table types it recognizes. It then picks the display text from vName by the
 * global language index, and for delivery addresses and payment methods replaces that text and
 * ties the check state to the default flag. The two shorter constructors both chain into it. Only
 * vText, vIsVisibleCheckButton and vIsVisibleButton raise PropertyChanged, so a bound view sees
 * later changes to those three alone.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using velmeTia;
using Xamarin.Forms;
namespace solvaRa {

    public class itemDisplay : INotifyPropertyChanged {
        public itemDisplay(object initItem, double initImageWidth, double initImageHeight, string initIconText,
                           double iconFontSize, double iconHeight, bool isVisibleCheckButton,
                           object initParameter, string initVImage) {
            // The wrapped object is kept whole so a page can cast it back, as the gift card list
            // does when reading the selection.
            this.vObjItem = initItem;
            this.vText = "";
            this.vInt16 = 0;
            this.vImage = "";
            this.vObjParameter = null;
            this.vLabelTextSize = 28;
            this.vText1 = "";
            this.vText2 = "";
            this.vIconText = initIconText;
            this.vVisibilityIcon = false;
            this.vImageWidth = initImageWidth;
            this.vImageHeight = initImageHeight;
            this.vIconFontSize = iconFontSize;
            this.vIconOpacity = 0.5;
            this.vIconHeight = iconHeight;
            this.vLightColor = 3;
            this.vIconSource = "";
            this.vIsLightColorVisibility = true;
            // For addresses and payment methods this is overwritten below with the item's default
            // flag.
            this.vIsVisibleCheckButton = isVisibleCheckButton;
            this.vObjParameter = initParameter;
            this.vVisPress = false;
            this.vVisPressSpeed = 0;
            this.vIsOpen = false;
            this.vPictureWid = 80;
            this.vPictureHei = 80;
            this.vProgressBarSize = 1;
            this.vTaskID = 0;
            this.vLayoutWid = 0;
            this.vLayoutHei = 0;
            this.vVImage = initVImage;
            this.vBackgroundColor = "";
            this.vIsChange = false;
            this.vCenterText = "";
            this.vIsDimension = false;
            this.vFontSizeText = 18;
            this.vFontSizeCenterText = 20;
            this.vImageHeightRequest = 72;
            this.vImageWidthRequest = 72;
            this.vWidthRequest = 80;
            this.vHeightRequest = 110;
            this.vVisibleDias = false;
            this.vTempCopyDesc = "";
            this.vItemInt = 0;
            this.vTextLeft = "";

            // a menu item, a name (misc), a table or its section brings its names (its text in the language shown), picture and ID
            this.vName = new List<string> { "", "" };
            if (initItem is menuFoodType)
            {
                this.vName = ((menuFoodType)initItem).vFoodTypeName;
                this.vImage = ((menuFoodType)initItem).vImage;
            }
            else if (initItem is menuDish)
            {
                this.vName = ((menuDish)initItem).vDishName;
                this.vImage = ((menuDish)initItem).vImage;
                this.vItemID = ((menuDish)initItem).vItemID;
            }
            else if (initItem is menuSubDish)
            {
                this.vName = ((menuSubDish)initItem).vDishName;
                this.vImage = ((menuSubDish)initItem).vImage;
                this.vItemID = ((menuSubDish)initItem).vItemID;
            }
            else if (initItem is misc)
            {
                this.vName = ((misc)initItem).vName;
                this.vID = ((misc)initItem).vID;
            }
            else if (initItem is tableSection)
            {
                // A section supplies one name per language slot; a table has one name, so it fills
                // both slots and shows the same text in either language.
                this.vName = new List<string> { ((tableSection)initItem).vName1, ((tableSection)initItem).vName2 };
                this.vID = ((tableSection)initItem).vSectionID;
            }
            else if (initItem is table)
            {
                this.vName = new List<string> { ((table)initItem).vName, ((table)initItem).vName };
                this.vID = ((table)initItem).vID;
            }
            // maskLang indexes vName, so it must fall inside the list's range; with the default or
            // table lists that means 0 or 1, e.g. 1 on a tableSection gives vName2.
            this.vText = this.vName[globalVariable.maskLang];
            // a customer's address or card brings its text and whether it is the default
            if (initItem is deliveryAddress)
            {
                // These types match none of the checks above, so vText was empty until it is set
                // here.
                this.vText = initItem.ToString();
                // The chained assignment gives both values the vIsUseDefault flag, so only the
                // default address or payment method shows a check button, and it shows it checked.
                this.vIsCheck = this.vIsVisibleCheckButton = ((deliveryAddress)initItem).vIsUseDefault;
            }
            else if (initItem is paymentMethod)
            {
                this.vText = ((paymentMethod)initItem).vMaskAccount;
                this.vIsCheck = this.vIsVisibleCheckButton = ((paymentMethod)initItem).vIsUseDefault;
            }
        }

        /// <summary>
        /// Every parameter is optional; it passes false, null and an empty string for check-button
        /// visibility, parameter and vVImage. Called with no arguments, no type matches and vText
        /// comes out empty.
        /// </summary>
        public itemDisplay(object initItem = null, double initImageWidth = 0, double initImageHeight = 0, string initIconText = "",
                           double iconFontSize = 0, double iconHeight = 0)
            : this(initItem, initImageWidth, initImageHeight, initIconText, iconFontSize, iconHeight, false, null, "") {
        }

        /// <summary>
        /// Runs the full constructor first, then replaces whatever text it derived with the given
        /// text, which raises PropertyChanged.
        /// </summary>
        public itemDisplay(object initItem, string initText) : this(initItem) {
            this.vText = initText;
        }

        public object vObjItem { get; set; }
        public object vObjParameter { get; set; }
        public event PropertyChangedEventHandler PropertyChanged;

        string text;
        /// <summary>
        /// Raises the change on every set, even when the value is unchanged.
        /// </summary>
        public string vText { get => text; set { text = value; PropertyChanged?.Invoke(this, new PropertyChangedEventArgs(nameof(vText))); } }
        public Int16 vInt16 { get; set; }
        public string vImage { get; set; }
        public string vImageB { get; set; }
        public string vVImage { get; set; }
        public int vLabelTextSize { get; set; }
        public string vText1 { get; set; }
        public string vText2 { get; set; }
        public string vText2T { get; set; }
        public string vIconText { get; set; }
        public bool vVisibilityIcon { get; set; }
        public double vImageWidth { get; set; }
        public double vImageHeight { get; set; }
        public double vIconFontSize { get; set; }
        public double vIconOpacity { get; set; }
        public double vIconHeight { get; set; }
        public Int16 vLightColor { get; set; }
        public string vIconSource { get; set; }
        public bool vIsLightColorVisibility { get; set; }
        bool isVisibleCheckButton;
        /// <summary>
        /// Notifies so that a check button bound to this can be shown or hidden after the row is
        /// displayed.
        /// </summary>
        public bool vIsVisibleCheckButton { get => isVisibleCheckButton; set { isVisibleCheckButton = value; PropertyChanged?.Invoke(this, new PropertyChangedEventArgs(nameof(vIsVisibleCheckButton))); } }
        public bool vVisPress { get; set; }
        public Int32 vVisPressSpeed { get; set; }
        public bool vIsOpen { get; set; }
        public string vBackgroundColor { get; set; }
        public int vPictureWid { get; set; }
        public int vPictureHei { get; set; }
        public int vProgressBarSize { get; set; }
        public int vTaskID { get; set; }
        public int vLayoutWid { get; set; }
        public int vLayoutHei { get; set; }
        public bool vIsChange { get; set; }
        public string vCenterText { get; set; }
        public string vCenterText1 { get; set; }
        public bool vIsDimension { get; set; }
        public int vFontSizeText { get; set; }
        public int vFontSizeCenterText { get; set; }
        public int vImageHeightRequest { get; set; }
        public int vImageWidthRequest { get; set; }
        public int vWidthRequest { get; set; }
        public int vHeightRequest { get; set; }
        public bool vVisibleDias { get; set; }
        public string vTempCopyDesc { get; set; }
        public Int16 vItemInt { get; set; }
        public string vTextLeft { get; set; }

        public int vRightFontSize { get; set; }

        public string vImageStrPath { get; set; }

        /// <summary>
        /// Identifier and text properties default to empty strings instead of null, so a type that
        /// sets no ID still binds an empty value.
        /// </summary>
        public string vID { get; set; } = "";
        public string vItemID { get; set; } = "";
        public string vOrderDishID { get; set; } = "";
        public string vOrderSubDishID { get; set; } = "";
        public string vCategoryLineID { get; set; } = "";
        /// <summary>
        /// No initializer here; the main constructor always assigns it, and every constructor
        /// chains to that one.
        /// </summary>
        public List<string> vName { get; set; }
        public int vIndex { get; set; }
        public string vUrlImage { get; set; } = "";
        public string vUrlLargeImage { get; set; } = "";
        public bool vIsShowText { get; set; }
        public string vStrQty { get; set; } = "";
        public string vStrPrice { get; set; } = "";
        public string vLeftText { get; set; } = "";
        public string vRightText { get; set; } = "";
        public double vQty { get; set; }
        public double vPrice { get; set; }
        public double vTotal { get; set; }
        public bool vIsCheck { get; set; }
        bool isVisibleButton;
        /// <summary>
        /// Like vText, this notifies on every set so a bound button can be toggled after the row is
        /// shown.
        /// </summary>
        public bool vIsVisibleButton { get => isVisibleButton; set { isVisibleButton = value; PropertyChanged?.Invoke(this, new PropertyChangedEventArgs(nameof(vIsVisibleButton))); } }
        public bool vIsVisibleButton1 { get; set; }
        public double vItemHeight { get; set; }
        public double vItemWidth { get; set; }
        /// <summary>
        /// These defaults give a 14-point font with no attributes, a transparent background and the
        /// platform's default foreground color unless a page sets others.
        /// </summary>
        public double vFontSize { get; set; } = 14;
        public string vFontAttributes { get; set; } = "None";
        public Color vBackgroundColorObject { get; set; } = Color.Transparent;
        public Color vForegroundColorObject { get; set; } = Color.Default;
        public Color vSelectionColor { get; set; }
        public Color vUnSelectionColor { get; set; }
        public menuFoodType vDishMenuFoodType { get; set; }
        public order vLocalOrder { get; set; }

    }

    public class DataGridColumnDisplay
    {
        /// <summary>
        /// Defaults give an 80-wide, visible, read-only column with an empty header title.
        /// </summary>
        public DataGridColumnDisplay(string initColumnName, double initColumnWith = 80, bool initIsVisible = true
                                     , bool initIsEditable = false, string initColumnHeaderTitle = "")
        {
            this.vColumnName = initColumnName;
            this.vColumnWidth = initColumnWith;
            this.vColumnIsVisible = initIsVisible;
            this.vColumnIsEditable = initIsEditable;
            this.vColumnHeaderTitle = initColumnHeaderTitle;
        }


        public string vColumnName { get; set; }
        public string vColumnHeaderTitle { get; set; }
        public double vColumnWidth { get; set; }
        public bool vColumnIsVisible { get; set; }
        public bool vColumnIsEditable { get; set; }


    }

}
