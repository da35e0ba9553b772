/*
 * Builds one row of the order-line list: a ViewCell whose grid shows quantity, text and price,
 * with a minus, quantity and plus control drawn over the price column. InitializeComponent creates
 * this loader with root set to the page and wraps LoadDataTemplate in the list's DataTemplate, so
 * the list calls it whenever it needs a new cell. Every shown value comes from a binding against
 * the row's item. The two image buttons send their clicks to the page's btnMinus_Clicked and
 * btnPlus_Clicked.
 */
using System;
using Xamarin.Forms;

namespace solvaRa.Views
{
	public partial class PageOrderDetail : ContentPage
	{
		private sealed partial class OrderDetailTemplateLoader
		{
			/// <summary>
			/// Page whose click handlers the buttons join; it must be set before the first row is
			/// built, because making a handler delegate on a null root throws.
			/// </summary>
			internal PageOrderDetail root;
			/// <summary>
			/// Holds the template, the list, the frame and the enclosing containers up to the page,
			/// as set by InitializeComponent; LoadDataTemplate does not read it.
			/// </summary>
			internal object[] parentValues;

			/// <summary>
			/// Returns a new cell on each call. Binding paths resolve against the cell's
			/// BindingContext, so row items need properties with these names, and a missing one
			/// leaves that property at its default.
			/// </summary>
			internal object LoadDataTemplate()
			{
				ViewCell viewCell = new ViewCell();

				Grid listItem = new Grid
				{
					StyleId = "listItem",
					ColumnSpacing = 0.0,
					RowSpacing = 0.0,
					HorizontalOptions = LayoutOptions.FillAndExpand
				};
				Grid.SetRow(listItem, 0);
				listItem.SetBinding(VisualElement.BackgroundColorProperty, "vBackgroundColorObject");
				// The star widths 8:58:15 split the row into 81 parts, e.g. an 810-wide row gives
				// columns of 80, 580 and 150.
				listItem.ColumnDefinitions.Add(new ColumnDefinition { Width = new GridLength(8, GridUnitType.Star) });
				listItem.ColumnDefinitions.Add(new ColumnDefinition { Width = new GridLength(58, GridUnitType.Star) });
				listItem.ColumnDefinitions.Add(new ColumnDefinition { Width = new GridLength(15, GridUnitType.Star) });
				// One Auto row, so the row height follows the tallest child, which the list's
				// HasUnevenRows lets each row keep.
				listItem.RowDefinitions.Add(new RowDefinition { Height = GridLength.Auto });

				Label lblQty = new Label
				{
					HorizontalOptions = LayoutOptions.CenterAndExpand,
					HorizontalTextAlignment = TextAlignment.Center
				};
				lblQty.SetBinding(Label.TextProperty, "vStrQty");
				// All three labels use the same font size, attribute and colour paths, so one item
				// value restyles the whole row.
				lblQty.SetBinding(Label.FontSizeProperty, "vFontSize");
				lblQty.SetBinding(Label.FontAttributesProperty, "vFontAttributes");
				lblQty.SetBinding(Label.TextColorProperty, "vForegroundColorObject");
				Grid.SetColumn(lblQty, 0);
				Grid.SetRow(lblQty, 0);
				listItem.Children.Add(lblQty);

				Label lblText = new Label();
				lblText.SetBinding(Label.TextProperty, "vText");
				lblText.SetBinding(Label.FontSizeProperty, "vFontSize");
				lblText.SetBinding(Label.FontAttributesProperty, "vFontAttributes");
				lblText.SetBinding(Label.TextColorProperty, "vForegroundColorObject");
				Grid.SetColumn(lblText, 1);
				Grid.SetRow(lblText, 0);
				listItem.Children.Add(lblText);

				Label lblPrice = new Label
				{
					HorizontalOptions = LayoutOptions.End
				};
				lblPrice.SetBinding(Label.TextProperty, "vStrPrice");
				lblPrice.SetBinding(Label.FontSizeProperty, "vFontSize");
				lblPrice.SetBinding(Label.FontAttributesProperty, "vFontAttributes");
				lblPrice.SetBinding(Label.TextColorProperty, "vForegroundColorObject");
				Grid.SetColumn(lblPrice, 2);
				Grid.SetRow(lblPrice, 0);
				listItem.Children.Add(lblPrice);

				// Shares column 2 with lblPrice, so when vIsVisibleButton1 is true the controls
				// cover the price. Its three equal columns split a 150 width into 50 each.
				Grid gridButtons = new Grid
				{
					HorizontalOptions = LayoutOptions.FillAndExpand
				};
				gridButtons.SetBinding(VisualElement.IsVisibleProperty, "vIsVisibleButton1");
				Grid.SetColumn(gridButtons, 2);
				gridButtons.ColumnDefinitions.Add(new ColumnDefinition { Width = new GridLength(1, GridUnitType.Star) });
				gridButtons.ColumnDefinitions.Add(new ColumnDefinition { Width = new GridLength(1, GridUnitType.Star) });
				gridButtons.ColumnDefinitions.Add(new ColumnDefinition { Width = new GridLength(1, GridUnitType.Star) });

				ImageButton btnMinus = new ImageButton
				{
					StyleId = "btnMinus",
					Source = ImageSource.FromFile("minusQty.png"),
					BackgroundColor = Color.Transparent,
					HeightRequest = 50.0,
					HorizontalOptions = LayoutOptions.FillAndExpand
				};
				Grid.SetColumn(btnMinus, 0);
				// A handler is attached for each created cell. The ImageButton arrives as sender,
				// and its CommandParameter holds the row's vObjItem, so the clicked item can be
				// reached through it.
				btnMinus.Clicked += new EventHandler(root.btnMinus_Clicked);
				btnMinus.SetBinding(ImageButton.CommandParameterProperty, "vObjItem");
				btnMinus.SetBinding(VisualElement.IsVisibleProperty, "vIsVisibleButton1");
				gridButtons.Children.Add(btnMinus);

				Label lblChangeQt = new Label
				{
					StyleId = "lblChangeQt",
					FontSize = Device.GetNamedSize(NamedSize.Title, typeof(Label)),
					FontAttributes = FontAttributes.Bold,
					VerticalOptions = LayoutOptions.FillAndExpand,
					VerticalTextAlignment = TextAlignment.Center,
					HorizontalOptions = LayoutOptions.FillAndExpand,
					HorizontalTextAlignment = TextAlignment.Center
				};
				Grid.SetColumn(lblChangeQt, 1);
				lblChangeQt.SetBinding(Label.TextProperty, "vText2");
				lblChangeQt.SetBinding(Label.TextColorProperty, "vForegroundColorObject");
				gridButtons.Children.Add(lblChangeQt);

				ImageButton btnPlus = new ImageButton
				{
					StyleId = "btnPlus",
					Source = ImageSource.FromFile("plusQty.png"),
					BackgroundColor = Color.Transparent,
					HeightRequest = 50.0,
					HorizontalOptions = LayoutOptions.FillAndExpand
				};
				Grid.SetColumn(btnPlus, 2);
				btnPlus.Clicked += new EventHandler(root.btnPlus_Clicked);
				btnPlus.SetBinding(ImageButton.CommandParameterProperty, "vObjItem");
				btnPlus.SetBinding(VisualElement.IsVisibleProperty, "vIsVisibleButton1");
				gridButtons.Children.Add(btnPlus);

				listItem.Children.Add(gridButtons);
				viewCell.View = listItem;
				return viewCell;
			}
		}
	}
}
