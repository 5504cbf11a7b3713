// Plain stand-in for Xceed.Wpf.Toolkit's Wizard and WizardPage, outside WPF controls that 037's task
// window (Tasks/WindowTaskDetails.xaml) uses; written from that window's XAML and code-behind.
// The Wizard holds its WizardPages as items and shows one at a time (CurrentPage) above a row of
// Back, Next, Finish and Cancel buttons; each change of page raises PageChanged. Finish closes the
// window with DialogResult True when FinishButtonClosesWindow is set; Cancel closes it with False.
namespace Xceed.Wpf.Toolkit
{
    using System;
    using System.Collections.Specialized;
    using System.Windows;
    using System.Windows.Controls;

    public class Wizard : ItemsControl
    {
        public static readonly DependencyProperty CurrentPageProperty = DependencyProperty.Register(
            "CurrentPage", typeof(WizardPage), typeof(Wizard),
            new FrameworkPropertyMetadata(null, (d, e) => ((Wizard)d).OnCurrentPageChanged()));

        public static readonly DependencyProperty FinishButtonClosesWindowProperty = DependencyProperty.Register(
            "FinishButtonClosesWindow", typeof(bool), typeof(Wizard), new FrameworkPropertyMetadata(false));

        public static readonly RoutedEvent PageChangedEvent = EventManager.RegisterRoutedEvent(
            "PageChanged", RoutingStrategy.Bubble, typeof(RoutedEventHandler), typeof(Wizard));

        private Button _back, _next, _finish;

        static Wizard()
        {
            // Pages lie on top of each other in one cell; only the current one is visible.
            var panel = new ItemsPanelTemplate(new FrameworkElementFactory(typeof(Grid)));
            panel.Seal();
            ItemsPanelProperty.OverrideMetadata(typeof(Wizard), new FrameworkPropertyMetadata(panel));
            TemplateProperty.OverrideMetadata(typeof(Wizard), new FrameworkPropertyMetadata(MakeTemplate()));
        }

        public WizardPage CurrentPage
        {
            get { return (WizardPage)GetValue(CurrentPageProperty); }
            set { SetValue(CurrentPageProperty, value); }
        }

        public bool FinishButtonClosesWindow
        {
            get { return (bool)GetValue(FinishButtonClosesWindowProperty); }
            set { SetValue(FinishButtonClosesWindowProperty, value); }
        }

        public event RoutedEventHandler PageChanged
        {
            add { AddHandler(PageChangedEvent, value); }
            remove { RemoveHandler(PageChangedEvent, value); }
        }

        private static ControlTemplate MakeTemplate()
        {
            var root = new FrameworkElementFactory(typeof(Border));
            root.SetValue(Border.BackgroundProperty, new TemplateBindingExtension(BackgroundProperty));
            var dock = new FrameworkElementFactory(typeof(DockPanel));
            root.AppendChild(dock);

            var buttons = new FrameworkElementFactory(typeof(StackPanel));
            buttons.SetValue(DockPanel.DockProperty, Dock.Bottom);
            buttons.SetValue(StackPanel.OrientationProperty, Orientation.Horizontal);
            buttons.SetValue(HorizontalAlignmentProperty, HorizontalAlignment.Right);
            buttons.SetValue(MarginProperty, new Thickness(4));
            foreach (var name in new[] { "Back", "Next", "Finish", "Cancel" })
            {
                // The template has only Back, Next, Finish and Cancel buttons; the toolkit's
                // Wizard also has a Help button.
                var button = new FrameworkElementFactory(typeof(Button), "PART_" + name);
                button.SetValue(ContentControl.ContentProperty, name == "Back" ? "< Back" : name == "Next" ? "Next >" : name);
                button.SetValue(MinWidthProperty, 75.0);
                button.SetValue(MarginProperty, new Thickness(4, 0, 0, 0));
                buttons.AppendChild(button);
            }
            dock.AppendChild(buttons);
            dock.AppendChild(new FrameworkElementFactory(typeof(ItemsPresenter)));

            var template = new ControlTemplate(typeof(Wizard)) { VisualTree = root };
            template.Seal();
            return template;
        }

        /// <summary>
        /// In this stub Cancel always closes the window, with no CancelButtonClosesWindow setting
        /// as the toolkit has, and no Next, Previous, Finish, Cancel or Help events are raised,
        /// only PageChanged.
        /// </summary>
        public override void OnApplyTemplate()
        {
            base.OnApplyTemplate();
            _back = (Button)GetTemplateChild("PART_Back");
            _next = (Button)GetTemplateChild("PART_Next");
            _finish = (Button)GetTemplateChild("PART_Finish");
            _back.Click += (s, e) => Move(-1);
            _next.Click += (s, e) => Move(1);
            _finish.Click += (s, e) => { if (FinishButtonClosesWindow) CloseWindow(true); };
            ((Button)GetTemplateChild("PART_Cancel")).Click += (s, e) => CloseWindow(false);
            UpdateButtons();
        }

        protected override void OnItemsChanged(NotifyCollectionChangedEventArgs e)
        {
            base.OnItemsChanged(e);
            if (CurrentPage == null || !Items.Contains(CurrentPage))
                CurrentPage = Items.Count > 0 ? Items[0] as WizardPage : null;
            else
                OnCurrentPageChanged();
        }

        private void Move(int step)
        {
            int index = Items.IndexOf(CurrentPage) + step;
            if (index >= 0 && index < Items.Count)
                CurrentPage = (WizardPage)Items[index];
        }

        private void OnCurrentPageChanged()
        {
            foreach (var item in Items)
            {
                var page = item as UIElement;
                if (page != null)
                    page.Visibility = ReferenceEquals(page, CurrentPage) ? Visibility.Visible : Visibility.Collapsed;
            }
            UpdateButtons();
            RaiseEvent(new RoutedEventArgs(PageChangedEvent, this));
        }

        private void UpdateButtons()
        {
            if (_back == null) return;
            int index = Items.IndexOf(CurrentPage);
            _back.IsEnabled = index > 0;
            _next.IsEnabled = index >= 0 && index < Items.Count - 1;
            _finish.IsEnabled = FinishButtonClosesWindow;
        }

        private void CloseWindow(bool result)
        {
            var window = Window.GetWindow(this);
            if (window == null) return;
            try
            {
                window.DialogResult = result; // closes a window shown with ShowDialog
            }
            catch (InvalidOperationException)
            {
                window.Close(); // a window shown with Show has no DialogResult
            }
        }
    }

    /// <summary>One page of a Wizard: its content drawn on its Background.</summary>
    public class WizardPage : ContentControl
    {
        /// <summary>
        /// Unlike the toolkit's WizardPage, this page has no Title, Description, page type or
        /// per-page button settings.
        /// </summary>
        static WizardPage()
        {
            var border = new FrameworkElementFactory(typeof(Border));
            border.SetValue(Border.BackgroundProperty, new TemplateBindingExtension(BackgroundProperty));
            border.AppendChild(new FrameworkElementFactory(typeof(ContentPresenter)));
            var template = new ControlTemplate(typeof(WizardPage)) { VisualTree = border };
            template.Seal();
            TemplateProperty.OverrideMetadata(typeof(WizardPage), new FrameworkPropertyMetadata(template));
        }
    }
}
