/*
 * Carries the card number text of one read to subscribers; it is set once at construction and is
 * read-only after that.
 */
using System;

namespace GALVONIA.OrdercardLibrary.EventArguments
{
    public class OrdercardReadEventArgs : EventArgs
    {
		private string _cardNumber;
        
        public OrdercardReadEventArgs(string CardNumber)
        {
			_cardNumber = CardNumber;
        }

        public string CardNumber
        {
            get { return _cardNumber; }
        }
    }
}
