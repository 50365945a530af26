/*
 * Generic contract whose single parameterless client method returns an instance of T.
 */
namespace SATProcessCore.Infraestructure.WebServices.Consumer
{
    public interface IConsumer<T>
    {
        T client();
    }
}
