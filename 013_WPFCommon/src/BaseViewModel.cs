/*
 * Base for view models that raises INotifyPropertyChanged notifications and offers helpers for
 * design-mode checks and for splitting a Win32-style key value into a WPF Key and ModifierKeys.
 * Subscribers are stored in one delegate field that the event accessors update without locks, and
 * both OnPropertyChanged and OnPropertiesChanged invoke that field directly. GetInputKey and
 * GetInputModifiers read the same three modifier bits from one int, so a caller passes the same
 * value to both to get the key and its modifiers.
 */
using System;
using System.ComponentModel;
using System.Windows;
using System.Windows.Input;

namespace WPFCommon
{

    /// <summary>
    /// INotifyPropertyChangedを実装し、プロパティ変更通知のイベントを実装する。ビューモデルの基底クラスとして利用する。
    /// </summary>
    public class BaseViewModel : INotifyPropertyChanged
    {

        /// <summary>
        /// プロパティが変更された際のイベント。
        /// </summary>
        private PropertyChangedEventHandler PropertyChangedEvent;
        public event PropertyChangedEventHandler PropertyChanged
        {
            // Lock-free subscribe: combine the handler with a snapshot of the field, then swap it
            // in only if the field still holds that snapshot; if another thread changed it
            // meanwhile, CompareExchange returns the newer value and the loop retries with it.
            add
            {
                PropertyChangedEventHandler current = PropertyChangedEvent;
                PropertyChangedEventHandler tmp;
                do
                {
                    tmp = current;
                    current = System.Threading.Interlocked.CompareExchange(ref PropertyChangedEvent, (PropertyChangedEventHandler)Delegate.Combine(tmp, value), tmp);
                }
                while (current != tmp);
            }

            // Same retry loop as add, using Delegate.Remove; removing a handler that is not
            // subscribed leaves the invocation list as it was.
            remove
            {
                PropertyChangedEventHandler current = PropertyChangedEvent;
                PropertyChangedEventHandler tmp;
                do
                {
                    tmp = current;
                    current = System.Threading.Interlocked.CompareExchange(ref PropertyChangedEvent, (PropertyChangedEventHandler)Delegate.Remove(tmp, value), tmp);
                }
                while (current != tmp);
            }
        }

        /// <summary>
        /// プロパティの変更を通知する。
        /// </summary>
        /// <param name="name">変更するプロパティ名</param>
        protected virtual void OnPropertyChanged(string name)
        {
            if (PropertyChangedEvent != null)
            {
                PropertyChangedEvent(this, new PropertyChangedEventArgs(name));
            }
        }

        /// <summary>
        /// プロパティグループの変更を通知する。
        /// </summary>
        /// <param name="names">変更するプロパティ名の配列</param>
        protected virtual void OnPropertiesChanged(params string[] names)
        {
            // Raises one event per name, in array order; an empty array raises nothing.
            foreach (string name in names)
            {
                if (PropertyChangedEvent != null)
                {
                    PropertyChangedEvent(this, new PropertyChangedEventArgs(name));
                }
            }
        }

        /// <summary>
        /// デザインモードかどうかを判定する。
        /// </summary>
        /// <returns>デザインモードならTrue、それ以外はFalse</returns>
        protected bool IsInDesignMode
        {
            // A fresh DependencyObject is used only to read the design-mode flag, so the result
            // does not depend on any element bound to this view model.
            get { return DesignerProperties.GetIsInDesignMode(new DependencyObject()); }
        }

        /// <summary>
        /// WPFのキー情報へ変換する。
        /// </summary>
        /// <param name="keyData">Win32のキー情報</param>
        /// <returns>WPFのキー情報</returns>
        protected System.Windows.Input.Key GetInputKey(int keyData)
        {
            // Clears the Alt, Control and Shift bits one by one so only the key code reaches
            // KeyFromVirtualKey; for example 0x20041 becomes 0x41 before conversion.
            if ((keyData & 0x40000) == 0x40000)
            {
                keyData -= 0x40000;
            }
            if ((keyData & 0x20000) == 0x20000)
            {
                keyData -= 0x20000;
            }
            if ((keyData & 0x10000) == 0x10000)
            {
                keyData -= 0x10000;
            }

            return System.Windows.Input.KeyInterop.KeyFromVirtualKey(keyData);
        }

        /// <summary>
        /// WPFの入力修飾子情報へ変換する。
        /// </summary>
        /// <param name="keyData">Win32のキー情報</param>
        /// <returns>WPFの入力修飾子情報</returns>
        protected System.Windows.Input.ModifierKeys GetInputModifiers(int keyData)
        {
            // Shift is reported only when neither Alt nor Control is set: Control+Shift yields
            // Control, Alt+Shift yields Alt, and Alt+Control+Shift yields Alt|Control.
            bool isAlt = false;
            bool isControl = false;
            bool isShift = false;

            //win32のAlt、Control、Shiftの有無を確認
            if ((keyData & 0x40000) == 0x40000)
            {
                //Alt
                isAlt = true;
            }
            if ((keyData & 0x20000) == 0x20000)
            {
                //Control
                isControl = true;
            }
            if ((keyData & 0x10000) == 0x10000)
            {
                //Shift
                isShift = true;
            }

            //戻り値を以下で指定する。


            //Alt
            if (isAlt == true && isControl == false)
                return System.Windows.Input.ModifierKeys.Alt;
            //Control
            if (isControl == true && isAlt == false)
                return System.Windows.Input.ModifierKeys.Control;
            //Alt + Control
            if (isAlt == true && isControl == true)
                return System.Windows.Input.ModifierKeys.Alt | System.Windows.Input.ModifierKeys.Control;
            //Shift
            if (isShift == true)
                return System.Windows.Input.ModifierKeys.Shift;

            //上記以外はNoneを戻す
            return ModifierKeys.None;
        }
    }
}
