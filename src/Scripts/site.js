// Põe o cursor no primeiro campo do formulário
document.addEventListener('DOMContentLoaded', function () {
    var campo = document.querySelector('input[type=text]');
    if (campo) campo.focus();
});
