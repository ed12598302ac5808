// Stand-in for stdole's IDispatch, which the served stdole package does not hold.
namespace stdole
{
    public interface IDispatch
    {
    }
}
