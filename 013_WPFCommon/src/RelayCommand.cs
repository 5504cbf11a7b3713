/*
 * Two ICommand implementations that forward Execute and CanExecute to delegates given at
 * construction: RelayCommand runs a parameterless Action, while RelayCommand2 passes the command
 * parameter to its Action<object>. Both ignore the parameter in CanExecute and hook
 * CanExecuteChanged to CommandManager.RequerySuggested, so WPF re-evaluates the predicate whenever
 * it suggests a requery rather than when the command itself signals.
 */
using System;
using System.Windows.Input;

namespace WPFCommon
{
    /// <summary>
    /// ICommandを実装したクラス。
    /// </summary>
    public partial class RelayCommand : ICommand
    {

        #region Constructors

        /// <summary>
        /// コンストラクター。
        /// </summary>
        /// <param name="methodToExecute">実行するアクション</param>
        /// <param name="canExecuteEvaluator">実行できるかどうかを評価するファンクション</param>
        public RelayCommand(Action methodToExecute, Func<bool> canExecuteEvaluator)
        {
            _methodToExecute = methodToExecute;
            _canExecuteEvaluator = canExecuteEvaluator;
        }
        #endregion // Constructors

        #region ICommand Members

        public event System.EventHandler CanExecuteChanged
        {
            add { CommandManager.RequerySuggested += value; }
            remove { CommandManager.RequerySuggested -= value; }
        }

        public bool CanExecute(object parameter)
        {
            // The command parameter is not passed to the evaluator; availability depends only on
            // state the delegate captures.
            return _canExecuteEvaluator.Invoke();
        }

        public void Execute(object parameter)
        {
            _methodToExecute.Invoke();
        }

        #endregion // ICommand Members
    }

    /// <summary>
    /// ICommandを実装したクラス。
    /// </summary>
    public partial class RelayCommand2 : ICommand
    {

        #region Constructors

        /// <summary>
        /// コンストラクター。
        /// </summary>
        /// <param name="methodToExecute">実行するアクション</param>
        /// <param name="canExecuteEvaluator">実行できるかどうかを評価するファンクション</param>
        public RelayCommand2(Action<object> methodToExecute, Func<bool> canExecuteEvaluator)
        {
            this._methodToExecute = methodToExecute;
            this._canExecuteEvaluator = canExecuteEvaluator;
        }
        #endregion // Constructors

        #region ICommand Members

        public event System.EventHandler CanExecuteChanged
        {
            add { CommandManager.RequerySuggested += value; }
            remove { CommandManager.RequerySuggested -= value; }
        }

        public bool CanExecute(object parameter)
        {
            return _canExecuteEvaluator.Invoke();
        }

        public void Execute(object parameter)
        {
            // Unlike RelayCommand, the binding's CommandParameter reaches the action here, and it
            // is null when none is set.
            _methodToExecute(parameter);
        }

        #endregion // ICommand Members
    }
}
