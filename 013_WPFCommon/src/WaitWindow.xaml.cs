/*
 * Progress window that shows a message while an Action runs on a separate thread, then closes
 * itself. The constructor binds the window to itself so the XAML can read Text, and starts the
 * worker immediately. When the action ends, normally or by exception, DoAction marshals back to
 * the UI thread to set DialogResult to true and close.
 */
using System;
using System.Windows;
using WPFCommon.My.Resources;
using Microsoft.VisualBasic.CompilerServices;
using System.Windows.Markup;

namespace WPFCommon
{
    /// <summary>
    /// 処理中ウインドウ。
    /// </summary>
    /// <remarks></remarks>
    public partial class WaitWindow : Window
    {

        private string _text;

        /// <summary>
        /// コンストラクター。
        /// </summary>
        /// <param name="message">通知メッセージ</param>
        /// <param name="method">実施する処理</param>
        /// <remarks></remarks>
        public WaitWindow(string message, Action method)
        {
            InitializeComponent();

            this.Icon = ImageConverter.ConvertImgToImageSource(WPFCommon.My.Resources.Resources.SIP.ToBitmap());
            this._text = message;
            // Binding to itself lets XAML bindings to Text read the message stored above.
            this.DataContext = this;


            System.Threading.Thread th = new System.Threading.Thread(() => {
                this.DoAction(method);
            });
            th.Name = "WaitWindow::DoAction";

            // The thread starts before the window is shown; the closing call later waits on the
            // dispatcher, which runs it once the UI thread processes its queue.
            th.Start();
        }

        public string Text
        {
            get { return this._text; }
        }

        /// <summary>
        /// バックグラウンド処理実行
        /// </summary>
        /// <param name="method"></param>
        private void DoAction(Action method)
        {
            //重たい処理を行う
            try
            {
                method();
            }
            catch (Exception ex)
            {
                // Exceptions from the action are recorded and then cleared through the Visual
                // Basic runtime helpers, so they are swallowed and the window still closes.
                ProjectData.SetProjectError(ex);
                ProjectData.ClearProjectError();
            }
            //ダイアログを終了
            this.Dispatcher.Invoke(new Action(() => {
                try
                {
                    // Setting DialogResult on a window not shown with ShowDialog throws
                    // InvalidOperationException; the catch below absorbs that and any failure from
                    // Close.
                    this.DialogResult = true;
                    this.Close();
                }
                catch (Exception ex)
                {
                    ProjectData.SetProjectError(ex);
                    ProjectData.ClearProjectError();
                }
            }));
        }
    }
}
