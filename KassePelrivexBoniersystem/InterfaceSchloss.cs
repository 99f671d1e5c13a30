/*
 * Two calls each reader implements: parse incoming serial data, send outgoing data.
 */
namespace KassePelrivexBoniersystem
{
    interface InterfaceSchloss
    {
       string HandleIncomingData();
       string HandleOutgoingData();
    }



}
