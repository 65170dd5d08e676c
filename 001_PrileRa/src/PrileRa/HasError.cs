/*
 * Collects error messages, each a log type plus text, alongside a flag that marks whether an error
 * occurred.
 */
using System.Collections.Generic;
using PrileRa;

namespace PrileRa
{
    public class HasError
    {
        private bool _flagHasError = false;
        public bool flagHasError
        {
            get
            {
                return _flagHasError;
            }
            set
            {
                _flagHasError = value;
                // Clearing the flag also empties the message list, while setting it to true leaves
                // existing messages in place.
                if (!value)
                    HasErrorMsgList.Clear();
            }
        }
        private List<HasErrorMsgStuct> hasErrorMsgList = new List<HasErrorMsgStuct>();
        public List<HasErrorMsgStuct> HasErrorMsgList { get => hasErrorMsgList; set => hasErrorMsgList = value; }

        public struct HasErrorMsgStuct
        {
            public EnumlogWriteType Type;
            public string? Text;
        }
    }
}
