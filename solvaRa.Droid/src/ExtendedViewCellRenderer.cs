/*
 * Renders ExtendedViewCell rows so a selected row shows the cell's SelectedBackgroundColor and a
 * deselected row gets its original background back. GetCellCore records the native view and its
 * starting background. OnCellPropertyChanged then flips a local flag on each IsSelected
 * notification instead of reading the cell's own value.
 */
using System.ComponentModel;
using Android.Graphics.Drawables;
using solvaRa.Views;
using Xamarin.Forms;
using Xamarin.Forms.Platform.Android;
using AView = Android.Views.View;
using Color = Android.Graphics.Color;

namespace solvaRa.Droid
{
    public class ExtendedViewCellRenderer : ViewCellRenderer
    {
        AView _cellCore;
        Drawable _unselectedBackground;
        bool _selected;

        protected override AView GetCellCore(Cell item, AView convertView, Android.Views.ViewGroup parent, Android.Content.Context context)
        {
            _cellCore = base.GetCellCore(item, convertView, parent, context);
            // Each newly built or recycled view starts as unselected, matching the background just
            // captured.
            _selected = false;
            _unselectedBackground = _cellCore.Background;
            return _cellCore;
        }

        protected override void OnCellPropertyChanged(object sender, PropertyChangedEventArgs args)
        {
            base.OnCellPropertyChanged(sender, args);

            if (args.PropertyName == "IsSelected")
            {
                // Toggling assumes IsSelected changes alternate, starting from unselected.
                _selected = !_selected;
                if (_selected)
                {
                    var extendedViewCell = sender as ExtendedViewCell;
                    _cellCore.SetBackgroundColor(extendedViewCell.SelectedBackgroundColor.ToAndroid());
                }
                else
                {
                    // Restores the drawable saved in GetCellCore rather than a color, so themed or
                    // ripple backgrounds return intact.
                    _cellCore.SetBackground(_unselectedBackground);
                }
            }
        }
    }
}
