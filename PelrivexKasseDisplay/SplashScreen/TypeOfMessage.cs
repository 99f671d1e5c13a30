/*
 * Names three message kinds, numbered zero to two: Success, Warning, Error.
 */
namespace Pelrivex.Kasse.Display.SplashScreen
{
    public enum TypeOfMessage
    {
        Success,
        Warning,
        Error
    }
}
