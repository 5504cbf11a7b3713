/*
 * Base for models that keep property values in a name-keyed Hashtable instead of backing fields
 * and raise PropertyChanged when a value is added, replaced or removed. Derived properties read
 * through GetValue or HasValue and write through SetValue, which decides whether anything changed
 * and then calls RaisePropertyChanged. A null value means absent: storing null deletes the entry,
 * and reading a missing name returns null. Subscribers are kept in a delegate field updated by
 * compare-and-swap loops.
 */
using System;
using System.Collections;
using System.ComponentModel;

namespace WPFCommon
{
    /// <summary>
    /// モデルの基底クラス。プロパティ変更通知のプロパティ変更通知を実装する。
    /// </summary>
    public class ModelBase : INotifyPropertyChanged
    {

        /// <summary>
        /// プロパティの値を保持しておくコレクション
        /// </summary>
        private readonly Hashtable _propertyValues;

        /// <summary>
        /// 格納しているオブジェクトの破棄処理をする際に、Trueを設定。プロパティの値を削除しない仕様にして、
        /// オブジェクトの破棄処理をしているときに、呼び出されるプロパティの値を変えるイベント対策。
        /// </summary>
        private bool _dispose = false;

        /// <summary>
        /// プロパティが変更された際のイベント。
        /// </summary>
        private PropertyChangedEventHandler PropertyChangedEvent;
        public event PropertyChangedEventHandler PropertyChanged
        {
            // Retries until the combined delegate is swapped in against an unchanged snapshot, so
            // concurrent subscriptions are not lost.
            add
            {
                PropertyChangedEventHandler current = PropertyChangedEvent;
                PropertyChangedEventHandler tmp;
                do
                {
                    tmp = current;
                    current = System.Threading.Interlocked.CompareExchange(ref PropertyChangedEvent, (PropertyChangedEventHandler)Delegate.Combine(tmp, value), tmp);
                }
                while (current != tmp);
            }

            remove
            {
                PropertyChangedEventHandler current = PropertyChangedEvent;
                PropertyChangedEventHandler tmp;
                do
                {
                    tmp = current;
                    current = System.Threading.Interlocked.CompareExchange(ref PropertyChangedEvent, (PropertyChangedEventHandler)Delegate.Remove(tmp, value), tmp);
                }
                while (current != tmp);
            }
        }

        /// <summary>
        /// コンストラクター。プロパティの値を保持していくコレクションを作成する。
        /// </summary>
        protected ModelBase()
        {
            //プロパティ値を格納していくコレクションを作成
            this._propertyValues = new Hashtable();
        }

        /// <summary>
        /// プロパティの値を取得する。
        /// </summary>
        /// <param name="name">プロパティ名</param>
        /// <returns></returns>
        protected object GetValue(string name)
        {
            // A stored value is never null, since SetValue removes the entry instead, so null here
            // means the name was never set or was cleared.
            if (this._propertyValues.ContainsKey(name))
            {
                return this._propertyValues[name];
            }

            return null;
        }

        /// <summary>
        /// プロパティの値からを取得できるかを判定する。
        /// <para>取得できない場合はfalseを戻す。</para>
        /// </summary>
        /// <param name="name"></param>
        /// <returns></returns>
        protected bool HasValue(string name)
        {
            // Because nulls are not stored, this gives the same answer as GetValue(name) != null.
            return this._propertyValues.ContainsKey(name);
        }

        /// <summary>
        /// プロパティの値を変更する。
        /// <para>引数で指定した値がnullの場合、プロパティの値を削除する。</para>
        /// </summary>
        /// <param name="name">プロパティ名</param>
        /// <param name="value">値</param>
        protected void SetValue(string name, object value)
        {
            // Tracks whether a notification is due; it stays false when null is set for a name
            // that has no entry.
            bool changed = false;

            // 値が存在するならば
            if (this._propertyValues.ContainsKey(name))
            {
                //引数で渡された値がnull
                if (value == null)
                {
                    //プロパティを削除
                    changed = true;
                    // Removing rather than storing null keeps every entry in the table non-null.
                    this._propertyValues.Remove(name);
                }
                else
                {
                    // 値が変わったなら
                    if (this._propertyValues[name] != value)
                    {
                        // The operands are typed object, so != compares references: assigning the
                        // same instance raises nothing, while a newly boxed int equal to the
                        // stored one still counts as a change.
                        changed = true;
                    }

                    //値を設定
                    this._propertyValues[name] = value;
                }
            }

            //値が設定されていないがプロパティ変更の通知を希望する場合
            else if (value != null)
            {
                // すぐに値をセット、プロパティ変更通知を行うフラグをON
                this._propertyValues.Add(name, value);
                changed = true;
            }

            // プロパティ変更通知
            if (changed)
            {
                // Notification is sent after the table is updated, so handlers that call GetValue
                // see the new value.
                this.RaisePropertyChanged(name);
            }
        }

        /// <summary>
        /// プロパティ変更通知を行う。
        /// </summary>
        /// <param name="name">プロパティ名</param>
        protected void RaisePropertyChanged(string name)
        {
            if (PropertyChangedEvent != null)
            {
                PropertyChangedEvent(this, new PropertyChangedEventArgs(name));
            }
        }
    }
}
