/*
 * An empty abstract base type shared by News and MaintenanceInfo.
 */
namespace WeldaBex.ViewModels
{
    public abstract class NewsBase
    {   
    }
}
