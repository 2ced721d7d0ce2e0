using System;

namespace ObroLin
{
    /// <summary>
    /// The three statements one module sends to the others: who sends, the command and its data.
    /// </summary>
    public class MyCustomEvent : EventArgs
    {
        public MyCustomEvent(string statement, string statement2, string statement3)
        {
            MyStatement = statement;
            MyStatement2 = statement2;
            MyStatement3 = statement3;
        }

        public string MyStatement { get; private set; }
        public string MyStatement2 { get; private set; }
        public string MyStatement3 { get; private set; }
    }

    /// <summary>
    /// The modules loaded in one process talk to each other through this static event: a module
    /// subscribes to RaiseEvent, and any module calls Trigger.
    /// </summary>
    public static class DLLTalk
    {
        public static event EventHandler<MyCustomEvent> RaiseEvent;

        public static void Trigger(string statement, string statement2, string statement3)
        {
            RaiseEvent?.Invoke(null, new MyCustomEvent(statement, statement2, statement3));
        }
    }
}
