/*
 * Declares a delegate type for handlers that take no arguments and return nothing.
 */
namespace KassePelrivexBoniersystem
{
    public delegate void BonTimerEventDelegate();
}
