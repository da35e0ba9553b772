// Stands in for DLToolkit.Forms.Controls.FlowListView: a ListView whose rows each hold FlowColumnCount items of FlowItemsSource,
// each drawn from FlowColumnTemplate; tapping an item raises FlowItemTapped.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Collections.Specialized;
using System.Linq;
using Xamarin.Forms;

namespace DLToolkit.Forms.Controls
{
    public class FlowListView : ListView
    {
        public static readonly BindableProperty FlowItemsSourceProperty = BindableProperty.Create(nameof(FlowItemsSource), typeof(IList), typeof(FlowListView), null, propertyChanged: ItemsSourceChanged);

        public static readonly BindableProperty FlowColumnCountProperty = BindableProperty.Create(nameof(FlowColumnCount), typeof(int), typeof(FlowListView), 1, propertyChanged: (bindable, oldValue, newValue) => ((FlowListView)bindable).LayoutRows());

        public static readonly BindableProperty FlowColumnTemplateProperty = BindableProperty.Create(nameof(FlowColumnTemplate), typeof(DataTemplate), typeof(FlowListView), null, propertyChanged: (bindable, oldValue, newValue) => ((FlowListView)bindable).LayoutRows());

        public static readonly BindableProperty FlowRowBackgroundColorProperty = BindableProperty.Create(nameof(FlowRowBackgroundColor), typeof(Color), typeof(FlowListView), Color.Transparent);

        /// <summary>
        /// This color is stored but no row reads it, so a tapped item is not highlighted here,
        /// while the library paints the tapped item with it.
        /// </summary>
        public static readonly BindableProperty FlowTappedBackgroundColorProperty = BindableProperty.Create(nameof(FlowTappedBackgroundColor), typeof(Color), typeof(FlowListView), Color.Transparent);

        public static readonly BindableProperty FlowLastTappedItemProperty = BindableProperty.Create(nameof(FlowLastTappedItem), typeof(object), typeof(FlowListView), null);

        public static void Init()
        {
        }

        public FlowListView()
        {
            SelectionMode = ListViewSelectionMode.None;
            ItemTemplate = new DataTemplate(() => new FlowRowCell(this));
        }

        public event EventHandler<ItemTappedEventArgs> FlowItemTapped;

        public IList FlowItemsSource
        {
            get => (IList)GetValue(FlowItemsSourceProperty);
            set => SetValue(FlowItemsSourceProperty, value);
        }

        public int FlowColumnCount
        {
            get => (int)GetValue(FlowColumnCountProperty);
            set => SetValue(FlowColumnCountProperty, value);
        }

        public DataTemplate FlowColumnTemplate
        {
            get => (DataTemplate)GetValue(FlowColumnTemplateProperty);
            set => SetValue(FlowColumnTemplateProperty, value);
        }

        public Color FlowRowBackgroundColor
        {
            get => (Color)GetValue(FlowRowBackgroundColorProperty);
            set => SetValue(FlowRowBackgroundColorProperty, value);
        }

        public Color FlowTappedBackgroundColor
        {
            get => (Color)GetValue(FlowTappedBackgroundColorProperty);
            set => SetValue(FlowTappedBackgroundColorProperty, value);
        }

        public object FlowLastTappedItem
        {
            get => GetValue(FlowLastTappedItemProperty);
            set => SetValue(FlowLastTappedItemProperty, value);
        }

        static void ItemsSourceChanged(BindableObject bindable, object oldValue, object newValue)
        {
            FlowListView listView = (FlowListView)bindable;
            if (oldValue is INotifyCollectionChanged oldCollection)
            {
                oldCollection.CollectionChanged -= listView.ItemsChanged;
            }
            if (newValue is INotifyCollectionChanged newCollection)
            {
                newCollection.CollectionChanged += listView.ItemsChanged;
            }
            listView.LayoutRows();
        }

        void ItemsChanged(object sender, NotifyCollectionChangedEventArgs e) => LayoutRows();

        // Cuts the items into rows of FlowColumnCount items each.
        void LayoutRows()
        {
            List<IList<object>> rows = new List<IList<object>>();
            if (FlowItemsSource != null)
            {
                int columnCount = Math.Max(1, FlowColumnCount);
                List<object> items = FlowItemsSource.Cast<object>().ToList();
                for (int index = 0; index < items.Count; index += columnCount)
                {
                    rows.Add(items.Skip(index).Take(columnCount).ToList());
                }
            }
            ItemsSource = rows;
        }

        internal void TapItem(IList<object> row, object item)
        {
            FlowLastTappedItem = item;
            FlowItemTapped?.Invoke(this, new ItemTappedEventArgs(row, item, FlowItemsSource.IndexOf(item)));
        }

        // One row: a grid of FlowColumnCount equal columns, each holding the column template's view bound to its item.
        class FlowRowCell : ViewCell
        {
            readonly FlowListView listView;

            public FlowRowCell(FlowListView initListView)
            {
                listView = initListView;
            }

            protected override void OnBindingContextChanged()
            {
                base.OnBindingContextChanged();
                if (!(BindingContext is IList<object> row))
                {
                    View = null;
                    return;
                }
                Grid grid = new Grid { ColumnSpacing = 0, BackgroundColor = listView.FlowRowBackgroundColor };
                for (int column = 0; column < Math.Max(1, listView.FlowColumnCount); column++)
                {
                    grid.ColumnDefinitions.Add(new ColumnDefinition { Width = GridLength.Star });
                }
                for (int column = 0; column < row.Count; column++)
                {
                    object item = row[column];
                    object content = listView.FlowColumnTemplate?.CreateContent();
                    View itemView = content as View ?? (content as ViewCell)?.View ?? new Label { Text = item?.ToString() };
                    itemView.BindingContext = item;
                    TapGestureRecognizer tap = new TapGestureRecognizer();
                    tap.Tapped += (sender, e) => listView.TapItem(row, item);
                    itemView.GestureRecognizers.Add(tap);
                    grid.Children.Add(itemView, column, 0);
                }
                View = grid;
            }
        }
    }
}
