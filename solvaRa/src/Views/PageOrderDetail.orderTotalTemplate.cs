/*
 * Builds rows for the totals list. Each row is a grid with three star columns holding end-aligned
 * labels for vStrQty, vText and vStrPrice, whose background and text colours come from the item's
 * colour paths.
 */
using Xamarin.Forms;
using Xamarin.Forms.Xaml;

namespace solvaRa.Views
{
    public partial class PageOrderDetail : ContentPage
    {
        // Loads the order total list's rows (lvOrderTotalDisplay), as OrderDetailTemplateLoader loads the order lines'.
        private sealed class OrderTotalTemplateLoader
        {
            internal PageOrderDetail root;
            internal object[] parentValues;

            internal object LoadDataTemplate()
            {
                // Makes a fresh DataTemplate on every call and creates its content at once, so
                // each call returns one new ViewCell, as the order-line loader does.
                return CreateOrderTotalTemplate().CreateContent();
            }
        }

        private static DataTemplate CreateOrderTotalTemplate()
        {
            return new DataTemplate(() =>
            {
                var grid = new Grid();
                grid.SetBinding(VisualElement.BackgroundColorProperty, "vBackgroundColorObject");
                // Widths 1:5:2 split the row into eighths, e.g. an 800-wide row gives 100, 500 and
                // 200.
                grid.ColumnDefinitions.Add(new ColumnDefinition { Width = new GridLength(1, GridUnitType.Star) });
                grid.ColumnDefinitions.Add(new ColumnDefinition { Width = new GridLength(5, GridUnitType.Star) });
                grid.ColumnDefinitions.Add(new ColumnDefinition { Width = new GridLength(2, GridUnitType.Star) });
                grid.RowDefinitions.Add(new RowDefinition { Height = GridLength.Auto });

                grid.Children.Add(CreateOrderTotalLabel("vStrQty"), 0, 0);
                grid.Children.Add(CreateOrderTotalLabel("vText"), 1, 0);
                grid.Children.Add(CreateOrderTotalLabel("vStrPrice"), 2, 0);

                return new ViewCell { View = grid };
            });
        }

        private static Label CreateOrderTotalLabel(string textPath)
        {
            var label = new Label { HorizontalOptions = LayoutOptions.End };
            label.SetBinding(Label.TextProperty, textPath);
            // Each label binds the same background path as its grid, so the row colour fills the
            // label area as well.
            label.SetBinding(VisualElement.BackgroundColorProperty, "vBackgroundColorObject");
            label.SetBinding(Label.TextColorProperty, "vForegroundColorObject");
            return label;
        }
    }      


     
}
