/*
 * Wraps a document comment status for lists. A null model stands for any status: it shows the
 * localized any-status text, has ID -1 and has no icon. The icon bytes are decoded once into a WPF
 * image and cached.
 */
using System;
using System.Windows.Media;
using BusinessLogic.Project;

namespace ActionItems.ViewModels
{
    public class DocCmtStatusViewModel : BaseViewModel
    {
        public DocCommentStatus Model { get; private set; }
        public DocCmtStatusViewModel(DocCommentStatus m, BaseViewModel p)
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
                    return Model.Description;
            }
            // Renaming is ignored for the null any-status entry.
            set
            {
                if (Model == null)
                {
                    return;
                }
                else
                    Model.Description = value;
            }
        }

        ImageSource m_convertedIcon;
        public System.Windows.Media.ImageSource Icon
        {
            get
            {
                // A failed decode leaves the cache null, so the next get tries again.
                if (m_convertedIcon == null && Model != null)
                {
                    System.Drawing.Image img;
                    try
                    {
                        // System.Drawing reads the model's bytes, and the resulting Bitmap is then
                        // converted for WPF.
                        img = System.Drawing.Image.FromStream(new System.IO.MemoryStream(Model.Icon));
                        if (img != null)
                        {
                            System.Drawing.Bitmap b = img as System.Drawing.Bitmap;
                            m_convertedIcon = WPFCommon.ImageConverter.ConvertImgToImageSource(b);
                        }
                    }
                    catch (Exception) { m_convertedIcon = null; }
                }
                return m_convertedIcon;
            }
        }

        public int ID
        {
            get
            {
                if (Model == null)
                {
                    // -1 marks the any-status entry.
                    return -1;
                }
                else
                    return Model.ID;
            }
        }

        public override bool Equals(object obj)
        {
            var v = obj as DocCmtStatusViewModel;
            // Compared by ID, so two any-status entries are equal to each other.
            return (v != null) && v.ID == ID;
        }

        public override int GetHashCode()
        {
            return base.GetHashCode();
        }
    }
}
