/*
 * A collapsible error bar that hides itself when its OK button is clicked or five seconds after it
 * becomes visible. Each time the control becomes visible, a new DispatcherTimer starts; hiding the
 * control stops the current timer, and the tick stops the timer and collapses the bar.
 */
using System;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Media.TextFormatting;
using System.Windows.Threading;

namespace Mileria.IndustrialCloud.Dialog
{
    /// <summary>
    /// ErrorMessageBar.xaml の相互作用ロジック
    /// </summary>
    public partial class ErrorMessageBar : UserControl
    {
        public ErrorMessageBar()
        {
            InitializeComponent();
            // Starting collapsed means the timer starts only once a caller makes the bar visible.
            this.Visibility = Visibility.Collapsed;
            this.timer = null;
        }

        private DispatcherTimer timer;

        /// <summary>
        /// OK ボタンクリックイベントハンドラ
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void ConfirmButton_Click(object sender, RoutedEventArgs e)
        {
            this.Visibility = Visibility.Collapsed;
        }

        /// <summary>
        /// 表示状態変更イベント ハンドラ
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void UserControl_IsVisibleChanged(object sender, DependencyPropertyChangedEventArgs e)
        {
            if((bool)e.NewValue)
            {
                // A fresh timer is made on each show, so a bar that is hidden and shown again gets
                // the full five seconds.
                this.timer = new DispatcherTimer();
                this.timer.Interval = TimeSpan.FromSeconds(5);
                this.timer.Tick += Timer_Tick;
                this.timer.Start();
            }
            else
            {
                this.timer?.Stop();
            }
        }

        private void Timer_Tick(object sender, EventArgs e)
        {
            // Stopping first keeps the tick from repeating. The collapse then raises
            // IsVisibleChanged, which calls Stop on the already stopped timer.
            this.timer?.Stop();
            this.Visibility = Visibility.Collapsed;
        }
    }
}
