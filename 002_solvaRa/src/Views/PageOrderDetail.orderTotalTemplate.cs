using Xamarin.Forms;
using Xamarin.Forms.Xaml;

namespace solvaRa.Views
{
    public partial class PageOrderDetail : ContentPage
    {
        // Loads the order total list's rows (lvOrderTotalDisplay), as lk loads the order lines'.
        private sealed class ll
        {
            internal PageOrderDetail root;
            internal object[] parentValues;

            internal object LoadDataTemplate()
            {
                return CreateOrderLineTemplate().CreateContent();
            }
        }

        private static DataTemplate CreateOrderLineTemplate()
        {
            return new DataTemplate(() =>
            {
                var grid = new Grid();
                grid.SetBinding(VisualElement.BackgroundColorProperty, "vBackgroundColorObject");
                grid.ColumnDefinitions.Add(new ColumnDefinition { Width = new GridLength(1, GridUnitType.Star) });
                grid.ColumnDefinitions.Add(new ColumnDefinition { Width = new GridLength(5, GridUnitType.Star) });
                grid.ColumnDefinitions.Add(new ColumnDefinition { Width = new GridLength(2, GridUnitType.Star) });
                grid.RowDefinitions.Add(new RowDefinition { Height = GridLength.Auto });

                grid.Children.Add(CreateOrderLineLabel("vStrQty"), 0, 0);
                grid.Children.Add(CreateOrderLineLabel("vText"), 1, 0);
                grid.Children.Add(CreateOrderLineLabel("vStrPrice"), 2, 0);

                return new ViewCell { View = grid };
            });
        }

        private static Label CreateOrderLineLabel(string textPath)
        {
            var label = new Label { HorizontalOptions = LayoutOptions.End };
            label.SetBinding(Label.TextProperty, textPath);
            label.SetBinding(VisualElement.BackgroundColorProperty, "vBackgroundColorObject");
            label.SetBinding(Label.TextColorProperty, "vForegroundColorObject");
            return label;
        }
    }      


     
}
