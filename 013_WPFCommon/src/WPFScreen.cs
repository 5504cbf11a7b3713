/*
 * Picks the monitor that shows the largest part of a window rectangle, using Windows Forms Screen
 * bounds in the same coordinate space as the rectangle. GetScreen asks GetWindowScreenAreaSize for
 * each screen; that method first checks IsOnScreen with a set of sample points and, if any hits,
 * clips the rectangle to the screen bounds axis by axis and multiplies the visible width and
 * height. A screen that fails the point test scores zero. The arithmetic is checked, so an
 * overflowing coordinate sum throws OverflowException.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

namespace WPFCommon
{
    public class WPFScreen
    {
        public WPFScreen()
        {
        }

        /// <summary>
        /// 一番大きく表示されている画面を取得。
        /// </summary>
        /// <param name="r">対象位置と大きさ</param>
        /// <returns>一番大きく表示されている画面</returns>
        public static Screen GetScreen(Rectangle r)
        {
            Screen[] screens = Screen.AllScreens;
            Screen scr = null;
            int size = 0;
            foreach (Screen s in screens)
            {
                int cur = GetWindowScreenAreaSize(s, r);
                // Only a strictly larger area replaces the current pick, so on a tie the screen
                // earlier in AllScreens order is kept.
                if (cur > size)
                {
                    size = cur;
                    scr = s;
                }
            }
            // If no screen scores above zero the first entry of AllScreens is returned, so a
            // window wholly off every screen still gets a screen.
            if (scr == null)
                scr = screens[0];
            return scr;
        }

        /// <summary>
        /// ディスプレイ表示の画面をどれくらいの面積で表示されているか算出。
        /// </summary>
        /// <param name="s">画面</param>
        /// <param name="r">位置と大きさ</param>
        /// <returns>ディスプレイ表示の画面の面積</returns>
        private static int GetWindowScreenAreaSize(Screen s, Rectangle r)
        {
            int width, height, size;
            // Example: a screen at (0,0) sized 1920x1080 and a window at (1800,100) sized 400x300:
            // the top-left corner is inside, X takes the right-overhang branch giving 1920-1800 =
            // 120, Y fits giving 300, so the area is 36000.
            if (IsOnScreen(s, r))
            {
                // X座標のセット
                if (r.Location.X < s.Bounds.X & checked(r.Location.X + r.Size.Width) > s.Bounds.Right)   //-- 左側に途中まで表示そして右側も表示される
                {
                    // The window spans the screen horizontally, so the visible width is the whole
                    // screen width.
                    width = s.Bounds.Width;
                }
                else if (r.Location.X < s.Bounds.X & checked(r.Location.X + r.Size.Width) <= s.Bounds.Right)   //-- 左側に途中まで表示そして右側も表示される不可
                {
                    // Both branches measure the overhang from the screen's left edge.
                    if (r.Location.X < 0)
                        width = checked(r.Size.Width + r.Location.X - s.Bounds.X);
                    else
                        width = checked(r.Size.Width - (s.Bounds.X - r.Location.X));
                }
                else if (r.Location.X >= s.Bounds.X & checked(r.Location.X + r.Size.Width) > s.Bounds.Right)  //-- 右側に途中まで表示される
                {
                    // Visible width runs from the window's left edge to the screen's right edge.
                    width = checked(s.Bounds.Right - r.Location.X);
                }
                else
                {
                    width = r.Size.Width;     //-- 幅が範囲内
                }

                // Y座標のセット
                if (r.Location.Y < s.Bounds.Y & checked(r.Location.Y + r.Size.Height) > s.Bounds.Bottom)   //-- 下側途中まで表示そして上側も表示される
                {
                    height = s.Bounds.Height;
                }
                else if (r.Location.Y < s.Bounds.Y & checked(r.Location.Y + r.Size.Height) <= s.Bounds.Bottom)   //-- 下側途中まで表示そして上側も表示される不可
                {
                    // Same clipping as the horizontal case: the visible height is the window's
                    // bottom minus the screen's top, e.g. a window at Y=-50 with height 200 on a
                    // screen at Y=0 gives 200-50-0 = 150.
                    if (r.Location.Y < 0)
                        height = checked(r.Size.Height + r.Location.Y - s.Bounds.Y);
                    else
                        height = checked(r.Size.Height - (s.Bounds.Y - r.Location.Y));
                }
                else if (r.Location.Y >= s.Bounds.Y & checked(r.Location.Y + r.Size.Height) > s.Bounds.Bottom)  //-- 上側途中まで表示される
                {
                    height = checked(s.Bounds.Bottom - r.Location.Y);
                }
                else
                {
                    height = r.Size.Height;     //-- 高さが範囲内
                }

                //ディスプレイに表示されている画面全体の大きさ
                size = checked(width * height);
            }
            else
            {
                // Zero lets GetScreen pass over this screen unless every screen scores zero.
                size = 0;
            }

            return size;
        }

        /// <summary>
        /// ウインドウの位置が表示されているかを取得。
        /// </summary>
        /// <param name="s">画面</param>
        /// <param name="r">ウインドウの位置と大きさ</param>
        /// <returns>ウインドウが表示されている場合は True、それ以外は False。</returns>
        private static bool IsOnScreen(Screen s, Rectangle r)
        {
            bool result;
            // w and h are the window's right and bottom edge coordinates, one past its last column
            // and row, matching how Rectangle stores those edges.
            int w = checked(r.Location.X + r.Size.Width);
            int h = checked(r.Location.Y + r.Size.Height);

            // r の一部が s に含まれているかどうか
            if (s.Bounds.Contains(r.Location)) //-- 左上
            {
                result = true;
            }
            else if (s.Bounds.Contains(w, r.Location.Y))   //-- 右上
            {
                result = true;
            }
            else if (s.Bounds.Contains(r.Location.X, h))   //-- 左下
            {
                result = true;
            }
            else if (s.Bounds.Contains(w, h))   //-- 右下
            {
                result = true;
            }
            else if (s.Bounds.Contains(checked((int)System.Math.Round(r.Location.X + (r.Size.Width * 0.2))), checked((int)System.Math.Round(r.Location.Y + (r.Size.Height * 0.2)))))  // 20%の左上
            {
                // Besides the four corners, points at 20%, 40%, 60% and 80% along the top-left to
                // bottom-right diagonal are tried, each rounded with Math.Round, so a window whose
                // corners all lie off this screen but whose middle crosses it still counts.
                result = true;
            }
            else if (s.Bounds.Contains(checked((int)System.Math.Round(r.Location.X + (r.Size.Width * 0.4))), checked((int)System.Math.Round(r.Location.Y + (r.Size.Height * 0.4)))))  // 40%の左上
            {
                result = true;
            }
            else if (s.Bounds.Contains(checked((int)System.Math.Round(r.Location.X + (r.Size.Width * 0.6))), checked((int)System.Math.Round(r.Location.Y + (r.Size.Height * 0.6)))))  // 60%の左上
            {
                result = true;
            }
            else if (s.Bounds.Contains(checked((int)System.Math.Round(r.Location.X + (r.Size.Width * 0.8))), checked((int)System.Math.Round(r.Location.Y + (r.Size.Height * 0.8)))))  // 80%の左上
            {
                result = true;
            }
            else
            {
                result = false;
            }
            return result;
        }
    }
}
