/*
 * Lets the user rebind the shortcuts of a ShortcutList bound through MyShortcutList. Clicking a
 * row selects it, clears the selection and background of every other shortcut, and takes keyboard
 * focus, so the next key combination goes to PreviewKeyDown and becomes the selected shortcut's
 * key data. Rows highlight under the pointer but keep the highlight only while selected. Dropping
 * segment data onto a segment-assign row binds that segment, and the button resets every shortcut
 * to its default keys with no segment.
 */
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using System.Windows.Media;

using WPFCommon;
using LngSelect;

namespace Shortcuts
{
    public partial class ShortcutView : UserControl
    {
        public ShortcutView()
        {
            InitializeComponent();
        }

        #region Dependency Properties

        /// <summary>
        /// Registered as dependency properties so the hosting window can bind the list and read the
        /// selection.
        /// </summary>
        public static readonly DependencyProperty MyShortcutListProperty =
            DependencyProperty.Register("MyShortcutList", typeof(ShortcutList), typeof(ShortcutView));
        public ShortcutList MyShortcutList
        {
            get { return (ShortcutList)GetValue(MyShortcutListProperty); }
            set { SetValue(MyShortcutListProperty, value); }
        }
        public static readonly DependencyProperty SelectedShortcutProperty =
            DependencyProperty.Register("SelectedShortcut", typeof(Shortcut), typeof(ShortcutView));
        public Shortcut SelectedShortcut
        {
            get { return (Shortcut)GetValue(SelectedShortcutProperty); }
            set { SetValue(SelectedShortcutProperty, value); }
        }
        #endregion

        private void Border_MouseEnter(object sender, MouseEventArgs e)
        {
            ((Shortcut)((Border)sender).DataContext).BackGround = new SolidColorBrush(Color.FromRgb(190, 230, 253));
        }
        /// <summary>
        /// A selected row keeps its highlight after the pointer leaves.
        /// </summary>
        private void Border_MouseLeave(object sender, MouseEventArgs e)
        {
            if (!((Shortcut)((Border)sender).DataContext).IsSelected)
            {
                ((Shortcut)((Border)sender).DataContext).BackGround = Brushes.Transparent;
            }
        }
        /// <summary>
        /// Reapplies the hover colour on each move, so a row under the pointer regains it after its
        /// background was reset.
        /// </summary>
        private void Border_MouseMove(object sender, MouseEventArgs e)
        {
            ((Shortcut)((Border)sender).DataContext).BackGround = new SolidColorBrush(Color.FromRgb(190, 230, 253));
        }
        private void Border_MouseDown(object sender, MouseButtonEventArgs e)
        {
            foreach (Shortcut csc in MyShortcutList)
            {
                csc.IsSelected = false;
                csc.BackGround = Brushes.Transparent;
            }
            SelectedShortcut = (Shortcut)((Border)sender).DataContext;
            SelectedShortcut.IsSelected = true;
            SelectedShortcut.BackGround = new SolidColorBrush(Color.FromRgb(190, 230, 253));
            // Focus is needed for the control to receive PreviewKeyDown and capture the next key
            // combination.
            Focus();
        }

        /// <summary>
        /// A key combination pressed while a shortcut is selected becomes its keys, as the Windows
        /// Forms key data (key code plus Alt, Control and Shift flags) that the main window compares.
        /// </summary>
        private void UserControl_PreviewKeyDown(object sender, KeyEventArgs e)
        {
            if (SelectedShortcut == null)
            {
                return;
            }
            // With Alt held the pressed key arrives as SystemKey.
            Key key = e.Key == Key.System ? e.SystemKey : e.Key;
            // WPF keys become virtual-key codes, which match the Windows Forms key codes; e.g.
            // Alt+E gives 69 | Keys.Alt = 262213, the same value the default list uses.
            System.Windows.Forms.Keys keyData = (System.Windows.Forms.Keys)KeyInterop.VirtualKeyFromKey(key);
            if ((Keyboard.Modifiers & ModifierKeys.Alt) != 0) keyData |= System.Windows.Forms.Keys.Alt;
            if ((Keyboard.Modifiers & ModifierKeys.Control) != 0) keyData |= System.Windows.Forms.Keys.Control;
            if ((Keyboard.Modifiers & ModifierKeys.Shift) != 0) keyData |= System.Windows.Forms.Keys.Shift;
            SelectedShortcut.KeyData = keyData;
            // Marks the key as handled so it doesn't go on to other controls.
            e.Handled = true;
        }

        private void Button_Click(object sender, RoutedEventArgs e)
        {
            // A fresh list carries the default bindings from its constructor and serves only as a
            // lookup here.
            ShortcutList sc = new ShortcutList();

            foreach (Shortcut scCur in MyShortcutList)
            {
                // Id 0 with an empty name reads as no segment.
                scCur.Segment.Id = 0;
                scCur.Segment.Name = "";
                scCur.KeyData = sc.GetFromType(scCur.ShortCutType).KeyData;
            }
        }

        private static bool IsSegmentAssign(Shortcut sc)
        {
            return sc.ShortCutType == ShortcutType.SEGMENT_ASSIGN1 | sc.ShortCutType == ShortcutType.SEGMENT_ASSIGN2 | sc.ShortCutType == ShortcutType.SEGMENT_ASSIGN3 | sc.ShortCutType == ShortcutType.SEGMENT_ASSIGN4 | sc.ShortCutType == ShortcutType.SEGMENT_ASSIGN5;
        }

        // Binding Drop
        private void TextBlock_DragEnter(object sender, DragEventArgs e)
        {
            Shortcut sc = (Shortcut)((Border)sender).DataContext;
            if (IsSegmentAssign(sc))
            {
                // Only segment-assign rows accept drags that carry segment data.
                if (e.Data.GetDataPresent("publicSegment"))
                {
                    e.Effects = DragDropEffects.All;
                }
            }
        }
        private void TextBlock_Drop(object sender, DragEventArgs e)
        {
            if (e.Data.GetDataPresent("publicSegment") & e.Data.GetDataPresent("publicSegmentName") & IsSegmentAssign((Shortcut)((Border)sender).DataContext))
            {
                long sgId = Microsoft.VisualBasic.CompilerServices.Conversions.ToLong(e.Data.GetData("publicSegment"));
                string sgName = e.Data.GetData("publicSegmentName").ToString();

                Shortcut sc = (Shortcut)((Border)sender).DataContext;
                // A drop with no positive id or with an empty name clears the binding instead.
                if (sgId > 0 & sgName.Length > 0)
                {
                    sc.Segment.Id = sgId;
                    sc.Segment.Name = sgName;
                }
                else
                {
                    sc.Segment.Id = 0;
                    sc.Segment.Name = "";
                }
            }
        }
    }
}
