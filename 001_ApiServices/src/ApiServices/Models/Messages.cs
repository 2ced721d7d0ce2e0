/*
 * Wraps a list of Message records, each holding text, a timestamp, a Direction int and its user,
 * firm login and firm ids. Messages keeps the given list by reference. Its parameterless
 * constructor leaves MessageList null.
 */
using System;
using System.Collections.Generic;
using System.Web;

namespace ApiServices.Models
{
    public class Messages
    {
        public List<Message> MessageList;

        public Messages(List<Message> inList)
        {
            MessageList = inList;
        }

        public Messages()
        {
        }

    }
    
    public class Message
    {
        public Message() { }
        /// <summary>
        /// Arguments map one to one onto the properties below, in the same order.
        /// </summary>
        public Message(string text, DateTime date, int direction, int userID, int firmLoginID, int firmID)
        {
            Text = text;
            Date = date;
            Direction = direction;
            UserID = userID;
            FirmLoginID = firmLoginID;
            FirmID = firmID;
        }
        public string Text { get; set; }
        public DateTime Date { get; set; }
        public int Direction { get; set; }
        public int UserID { get; set; }
        public int FirmLoginID { get; set; }
        public int FirmID { get; set; }
    }
}
