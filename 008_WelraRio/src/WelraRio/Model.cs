/*
 * Defines an enum whose members each carry a Description attribute holding a longer model label;
 * code that wants the label must read that attribute through reflection on the member.
 */
namespace WelraRio {
    using System.ComponentModel;

    namespace SigPadModels {
        internal static class Model {
            public enum TopazModel {
                [Description("T-L(BK)766")]
                M766,
                /// <summary>
                /// One label names two models in a single string, so this one member stands for
                /// both, as M755SE does below.
                /// </summary>
                [Description("T - L(BK)755 or T - L(BK)750")]
                M755,
                [Description("T - L(BK)462")]
                M462,
                [Description("T-L(BK)460")]
                M460,
                [Description("T-LBK43LC")]
                M43,
                [Description("T-LBK57GC")]
                M57,
                [Description("T-LBK766SE")]
                M766SE,
                [Description("T-LBK462SE")]
                M462SE,
                [Description("T-LBK755SE or T-LBK750SE")]
                M755SE
            }
        }
    }
}
