/*
 * Declares an empty class whose only constructor takes no arguments and does nothing.
 */
namespace MobileEntities
{
    public class MobileDbContext
    {
        public MobileDbContext()
        {
            
        }

    }
}
