/*
 * Defines billing procedures, each pairing a code from Codes with a display name and a service
 * type, and keeps a shared registry of them keyed by code. The registry is built on the first read
 * of All, and later reads return the same dictionary.
 */
using System;
using System.Collections.Generic;

namespace Billing
{
    public class Procedure
    {
        private Codes id_ = Codes.None;
        public Codes Id
        {
            get
            {
                return id_;
            }
        }

        private string name_ = "";
        public string Name
        {
            get
            {
                return name_;
            }
        }

        private Service.Types type_ = Service.Types.None;
        public Service.Types Type
        {
            get
            {
                return type_;
            }
        }

        public string Code
        {
            get
            {
                // Lowercases the enum member name, so Codes.T1019 gives "t1019" and Codes.None
                // gives "none".
                return id_.ToString().ToLower();
            }
        }

        public Procedure(Codes id, string name, Service.Types type)
        {
            name_ = name;
            id_ = id;
            type_ = type;
        }

        public string Info
        {
            get
            {
                // Joins the type's string form and the name with one space.
                return string.Format("{0} {1}", type_, name_);
            }
        }

        public enum Codes
        {
            /// <summary>
            /// None is the starting value of id_ and gets no entry in All.
            /// </summary>
            None,
            S5101,
            S5102,
            T1019,
            T1021,
            S5170            
        };

        private static void add(Procedure st)
        {
            // Assigning through the indexer means a repeated code replaces the earlier entry
            // instead of throwing.
            all_[st.Id] = st;
        }

        public class Dict_t : Dictionary<Codes, Procedure> { }
        
        static Dict_t all_ = null;

        public static Dict_t All
        {
            get
            {
                // The five procedures are added only when the dictionary does not exist yet, so
                // each later read reuses them.
                if (all_ == null)
                {
                    all_ = new Dict_t();

                    add(new Procedure(Codes.S5101, "PartTime", Service.Types.ADH));
                    add(new Procedure(Codes.S5102, "FullTime", Service.Types.ADH));
                    add(new Procedure(Codes.T1019, "per 15 minutes", Service.Types.PCS));
                    add(new Procedure(Codes.T1021, "per 30 minutes", Service.Types.PCS));
                    add(new Procedure(Codes.S5170, "per one meal", Service.Types.HDM));
                }
                
                return all_;
            }
        }
    }
}
