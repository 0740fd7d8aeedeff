using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Runtime.CompilerServices;
using System.Windows.Input;

namespace CalreVo.Wpf
{
    /// <summary>Base of the view models and models: raises PropertyChanged when SetProperty changes a value.</summary>
    public abstract class ObservableObject : INotifyPropertyChanged
    {
        public event PropertyChangedEventHandler PropertyChanged;

        /// <summary>Stores the value and raises PropertyChanged; false when the value was already there.</summary>
        protected bool SetProperty<T>(ref T storage, T value, [CallerMemberName] string propertyName = null)
        {
            if (EqualityComparer<T>.Default.Equals(storage, value))
                return false;
            storage = value;
            PropertyChanged?.Invoke(this, new PropertyChangedEventArgs(propertyName));
            return true;
        }
    }

    /// <summary>A command that runs an action, enabled while its optional predicate says so.</summary>
    public class RelayCommand : ICommand
    {
        private readonly Action<object> _Execute;
        private readonly Predicate<object> _CanExecute;

        public RelayCommand(Action<object> execute, Predicate<object> canExecute = null)
        {
            _Execute = execute ?? throw new ArgumentNullException(nameof(execute));
            _CanExecute = canExecute;
        }

        public event EventHandler CanExecuteChanged
        {
            add { CommandManager.RequerySuggested += value; }
            remove { CommandManager.RequerySuggested -= value; }
        }

        public bool CanExecute(object parameter)
        {
            return _CanExecute == null || _CanExecute(parameter);
        }

        public void Execute(object parameter)
        {
            _Execute(parameter);
        }
    }

    public delegate void RequestEventHandler(object sender, RequestEventArgs e);

    /// <summary>A request a view model sends to its view: Data in, Completed, Result and Message back.</summary>
    public class RequestEventArgs : EventArgs
    {
        public object Data { get; set; }
        public bool Completed { get; set; }
        public object Result { get; set; }
        public string Message { get; set; }
    }

    /// <summary>Event data carrying one value.</summary>
    public class GenericEventArgs<T> : EventArgs
    {
        public GenericEventArgs(T p_value)
        {
            value = p_value;
        }

        public T value { get; }
    }

    /// <summary>
    /// A view model's request to the view for an input box. The question and texts are fixed at
    /// construction; the view sets Result and Answer.
    /// </summary>
    public class MvvmInputBoxEventArgs : EventArgs
    {
        public MvvmInputBoxEventArgs(Action<object> p_action, string p_question, string p_title, string p_errorMsg, object p_defaultAnswer)
        {
            Action = p_action;
            Question = p_question;
            Title = p_title;
            ErrorMsg = p_errorMsg;
            DefaultAnswer = p_defaultAnswer;
        }

        public Action<object> Action { get; }
        public string Question { get; }
        public string Title { get; }
        public string ErrorMsg { get; }
        public object DefaultAnswer { get; }
        public bool Result { get; set; }
        public object Answer { get; set; }
    }
}
