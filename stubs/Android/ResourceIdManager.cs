// Stand-in for Android.Runtime.ResourceIdManager (Mono.Android): there is no Android runtime here,
// so the resource ids that aapt wrote into LanviVel.Droid's designer stay as they are.
namespace Android.Runtime
{
    public static class ResourceIdManager
    {
        public static void UpdateIdValues()
        {
        }
    }
}
