// Stand-in for the X9 viewer's object model (x9View): its licence object. There is no licence
// service here, so the licence always answers "free version" and nothing sets it otherwise.
namespace x9View
{
    public class AmpLM
    {
        /// <summary>Starts the licence object. The stand-in has no licence service to reach.</summary>
        public void Initialize()
        {
        }

        /// <summary>Always true: no key, file or setting unlocks the stand-in.</summary>
        public bool IsFreeVersion => true;

        /// <summary>X9.100-180 files need a licence, so the free version cannot process them.</summary>
        public bool CanProcess180 => !IsFreeVersion;
    }
}
