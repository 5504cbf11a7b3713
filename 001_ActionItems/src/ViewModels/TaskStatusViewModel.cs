/*
 * Wraps a task status for lists and selectors. A null model is the any-status entry: it shows the
 * localized any text, has ID -1 and has no icon. Equality is by ID, and the icon is decoded from
 * the model's bytes once and then cached.
 */
using System;
using BusinessLogic.Tasks;
using System.Windows.Media;

namespace ActionItems.ViewModels
{
    public class TaskStatusViewModel : BaseViewModel
    {
        /// <summary>
        /// Null only for the any-status entry.
        /// </summary>
        public BusinessLogic.Tasks.TaskStatus Model { get; private set; }
        public TaskStatusViewModel(BusinessLogic.Tasks.TaskStatus m, BaseViewModel p)
            : base(p)
        {
            Model = m;
        }

        public String Name
        {
            get
            {
                if (Model == null)
                {
                    return LngSelect.My.Resources.strings.status_any;
                }
                else
                    return Model.Text;
            }
            // Renaming the any-status entry does nothing.
            set
            {
                if (Model == null)
                {
                    return;
                }
                else
                    Model.Text = value;
            }
        }

        // Held as object, so the class also loads where WPF's ImageSource is missing (Mono).
        object m_convertedIcon;
        public System.Windows.Media.ImageSource Icon
        {
            get
            {
                if (m_convertedIcon == null && Model != null)
                {
                    // Any decode or conversion error leaves the cache null, so the next get tries
                    // again.
                    try
                    {
                        var img = System.Drawing.Image.FromStream(new System.IO.MemoryStream(Model.Icon));
                        var b = img as System.Drawing.Bitmap;
                        m_convertedIcon = WPFCommon.ImageConverter.ConvertImgToImageSource(b);
                    }
                    catch (Exception) { m_convertedIcon = null; }
                }
                return (ImageSource)m_convertedIcon;
            }
        }

        public int ID
        {
            get
            {
                if (Model == null)
                {
                    return -1;
                }
                else
                    return Model.ID;
            }
        }

        public override bool Equals(object obj)
        {
            var v = obj as TaskStatusViewModel;
            // Two any-status entries, both with ID -1, count as equal.
            return (v != null) && v.ID == ID;
        }

        public override int GetHashCode()
        {
            return base.GetHashCode();
        }
    }
}
